' Reads the back of an eDNI 3.0 identity card image with GdPicture OCR and fills ResDocIdentidad.
' It retries with different binarizations until the fields reach enough confidence.
' Obtener_Datos_eDni30_CaraB binarizes a clone of the caller's image and segments it into
' quadrants: res(0) is the ICAO zone, and the data and address lie above its Top. It then makes a
' first reading and lets a validation method turn field confidences into the correction code
' intCorregirDocTipoCorrecion, which picks a retry in a Select Case. Most retries rebinarize a
' fresh clone into imageid3, OCR it, parse the lines into SegundoDocIdentidad and merge only
' fields that score at least as well. Images, OCR arrays, flags and the code are instance fields
' shared by all methods, and the ROI lives on the shared oGdPictureImaging. Segmentar must
' therefore run before any method that reads res, and each Binarizar call must come before the OCR
' that reads imageid3.
Imports Accord.Vision.Detection
Imports GdPicture9
Imports Lorvivex.DigiIdentidad.DeteccionTipos
Imports Lorvivex.DigiIdentidad.EntidadComponentes
Imports Lorvivex.DigiIdentidad.FuncionesCadenas
Imports Lorvivex.DigiIdentidad.FuncionesCrearIamgenGdPicture
Imports Lorvivex.DigiIdentidad.FuncionesNumeroDocumento
Imports Lorvivex.DigiIdentidad.OCR
Imports Lorvivex.DigiIdentidad.ProcesarDocumentos.ClassEstructurarCuadrantes
Imports Lorvivex.DigiIdentidad.ProcesarDocumentos.ClassEstructurarCuadrantes.ModArrayOCR
Imports Lorvivex.DigiIdentidad.ProcesarDocumentos.Modelos.eDNI30
Imports Lorvivex.DigiIdentidad.ProcesarDocumentos.Segmentadores
Imports Lorvivex.DigiIdentidad.ProcesarDocumentos.Tomadecisiones.ComponentesTomaDecisiones

''' <summary>
''' Holds all state for one reading of the card's back side. Obtener_Datos_eDni30_CaraB resets only
''' the correction code, the image id and the font sizes. The flags TerceroIcaoOscuro,
''' segundointentobinarizarIcao, UltimaDireccion, NoProcesarDatosTercera and ErrorDireccionMasAbajo
''' keep their last values if the same instance is called again.
''' </summary>
Friend Class Obtener_eDNI30_CaraB
    ''' <summary>
    ''' ImageOriginalColor is the caller's GdPicture image id; it is only cloned here, never
    ''' modified or released. ImageBinarizadaPrimerPuntoCorte is the first binarized clone, which
    ''' the segmenter and the rotation check work on; the main function releases it before each of
    ''' its returns.
    ''' </summary>
    Private ImageOriginalColor, ImageBinarizadaPrimerPuntoCorte As Integer
    ''' <summary>
    ''' Most recent OCR lines. HacerOcrSoloICAO sets it to the ICAO lines,
    ''' HacerOcrSoloDatosEnArrayDatos appends the data lines to it, and HacerOcrCompleto replaces it
    ''' with a whole-image reading. The validation methods count its lines to choose a correction
    ''' code, so its length depends on which of these ran last.
    ''' </summary>
    Private arrOCR() As String
    ''' <summary>
    ''' Data-zone lines of the last data OCR; Nothing when that OCR returned only whitespace.
    ''' BinarizarSegundoDatos inspects it to choose the contrast of the next attempt, so it still
    ''' has to hold the previous reading when that method runs.
    ''' </summary>
    Private arrOCRDatos() As String
    ''' <summary>
    ''' ICAO-zone lines of the last HacerOcrSoloICAO. arrOCR is reassigned when data lines are
    ''' appended, so this field is the one that still holds only the ICAO lines.
    ''' </summary>
    Private arrOCRICAO() As String
    ''' <summary>
    ''' Address-band lines from HacerOcrSoloDatosConGuion; Nothing when cleaning left no lines even
    ''' after its smaller-font retry, in which case no address is parsed.
    ''' </summary>
    Private arrOCRDireccion() As String
    ''' <summary>
    ''' Selects an alternate binarization in three places: Sauvola instead of contrast 30 in
    ''' BinarizarPrimeroICAO, contrast and brightness -5 in BinarizarSegundoICAO, and a contrast
    ''' chosen from the previous data reading in BinarizarSegundoDatos. Some methods switch it on
    ''' only around one call, while the main flow's last ICAO attempt sets it True and leaves it
    ''' set.
    ''' </summary>
    Private segundointentobinarizarIcao As Boolean = False
    ''' <summary>
    ''' Built when the class is constructed, from the shared oGdPictureImaging, so that object must
    ''' already exist. Its PunteroAImagen has to be set before each Segmentar call.
    ''' </summary>
    Private segmentador As ISegmentador = New Segmentador_eDNI_CaraB(oGdPictureImaging)
    ''' <summary>
    ''' Quadrants returned by the segmenter. res(0) is the ICAO zone: everything above res(0).Top is
    ''' treated as the data area, and res(1)'s size fixes the address band and the start of the data
    ''' ROI. Every ROI below is derived from it, so it must be filled before any Binarizar or
    ''' HacerOcr method runs. An empty list makes res(0) throw, which the main Catch reports as
    ''' ErrorOCR.
    ''' </summary>
    Private res As List(Of Cuadrante)
    ''' <summary>
    ''' Correction code passed from the validation methods to the retry dispatcher. 0 means only the
    ''' address is retried, and 1 to 9 select a retry strategy in the main Select Case. 10 asks for
    ''' a contrast-50 data pass after the dispatch, and 11 is set for text that looks rotated 180
    ''' degrees or by ProcesarSegundoDatos_150 for a short arrOCR. During the first pass, 20 marks a
    ''' missing ICAO reading and 21 an unusable data reading, so 41 means both. Several Binarizar
    ''' methods also read it to pick their contrast.
    ''' </summary>
    Private intCorregirDocTipoCorrecion As Short
    ''' <summary>
    ''' Working image id. Most Binarizar methods release the previous one and clone
    ''' ImageOriginalColor again, so each attempt starts from the original colour pixels rather than
    ''' from an earlier binarization. 0 means no image is held.
    ''' </summary>
    Dim imageid3 As Integer = 0
    ''' <summary>
    ''' Result record, filled and refined by every pass. Nothing in this class creates it, so the
    ''' caller must assign it before calling Obtener_Datos_eDni30_CaraB.
    ''' </summary>
    Public ResDocIdentidad As ntnDocumentoIdentidad
    ''' <summary>
    ''' Scratch record for a retry. Each retry creates a new one and parses into it;
    ''' DecidirMejoresCamposDatos, DecidirMejoresCamposICAO and ProcesarDireccion then copy across
    ''' only the fields that score at least as well.
    ''' </summary>
    Dim SegundoDocIdentidad As ntnDocumentoIdentidad
    Private NumeroDNICorrecto As Boolean
    ''' <summary>
    ''' True selects the dark ICAO binarization in BinarizarSegundoICAO (contrast 160, or Sauvola
    ''' for eDNI40) and False the light one. In BinarizarTerceroNulos_e_ICAO, False adds contrast
    ''' 40. The main flow flips it between retries so that the next ICAO attempt uses the other
    ''' variant.
    ''' </summary>
    Private TerceroIcaoOscuro As Boolean = True
    Private vHacerCorreccion As Boolean

    ''' <summary>
    ''' Default OCR glyph limits. Obtener_Datos_eDni30_CaraB overwrites all five from
    ''' TamannosFuenteOCR at the start of each call, which also undoes the reductions of 2 that the
    ''' validation and binarization methods may apply during a call.
    ''' </summary>
    Private intMinAnchoFuenteOCR As Integer = 16
    Private intMaxAltoFuenteOCR As Integer = 45
    Private intMinAnchoFuenteOCR_SoloDatos As Integer = 16
    Private intMaxAltoFuenteOCR_SoloDatos As Integer = 36
    Private intMinAnchoFuenteOCR_Direccion As Integer = 16
    ''' <summary>
    ''' Set by the caller once it has rotated the image. While it is False, text detected as upside
    ''' down ends the call with ImagenVolteada; once it is True the same check is skipped, so a
    ''' rotated image cannot be rejected twice.
    ''' </summary>
    Public YaVolteado As Boolean = False
    ''' <summary>
    ''' When True, HacerOcrSoloDatosConGuion reads a taller address band, dividing res(1).Height by
    ''' 4.5 or 4.6 instead of 4.8 or 5. Nothing in this class sets it back to False.
    ''' </summary>
    Private UltimaDireccion As Boolean = False
    ''' <summary>
    ''' When True, ProcesarTerceroNulos_e_ICAO merges only the ICAO side of its whole-image reading
    ''' and leaves the data fields of ResDocIdentidad untouched.
    ''' </summary>
    Dim NoProcesarDatosTercera = False
    ''' <summary>
    ''' Set by ValidarPrimeroSegmentadoNuevo when the address or the parents' names are missing. For
    ''' images of 300 DPI or more, HacerOcrSoloDatosEnArrayDatos then starts the data ROI at
    ''' res(1).Height/5 instead of /5.4, a few pixels lower down the card.
    ''' </summary>
    Dim ErrorDireccionMasAbajo = False
    ''' <summary>
    ''' Entry point. It returns Correcto, ImagenVolteada, ErrorImagen or ErrorOCR and leaves what it
    ''' read in ResDocIdentidad. The caller's image id is only cloned; the first binarization and
    ''' the current working image are released before each return.
    ''' </summary>
    Public Function Obtener_Datos_eDni30_CaraB(ByVal ImageIDCaraB As Integer) As Resultado

        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        ' Reset per call, because the field outlives a call and the first-pass methods add to it.
        intCorregirDocTipoCorrecion = 0
        Try
            ' Kept so that each later Binarizar method can clone the untouched original.
            ImageOriginalColor = ImageIDCaraB
            res_func = BinarizarImagenPrimerPuntoCorte()
            If res_func.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                Return res_func
            End If
            ' Loads the general eDNI glyph limits first. The SoloDatos call below overwrites the
            ' same properties, so the general pair has to be copied out before it.
            Dim TamanosFuenteOCR As New TamannosFuenteOCR()
            TamanosFuenteOCR.ObtenerTamannoFuenteOCR(ntnTipoDocumento.eDNI, True)

            intMinAnchoFuenteOCR = TamanosFuenteOCR.intMinAnchoFuenteOCR
            intMaxAltoFuenteOCR = TamanosFuenteOCR.intMaxAltoFuenteOCR

            ' Reloads the same object with the data-zone limits, which also supply the address
            ' minimum width.
            TamanosFuenteOCR.TamannosOCR_eDNI30_CaraB_SoloDatos()

            intMinAnchoFuenteOCR_SoloDatos = TamanosFuenteOCR.intMinAnchoFuenteOCR
            intMaxAltoFuenteOCR_SoloDatos = TamanosFuenteOCR.intMaxAltoFuenteOCR

            ' Only a minimum is loaded for the address; its OCR uses the data-zone maximum height.
            intMinAnchoFuenteOCR_Direccion = TamanosFuenteOCR.intMinAnchoFuenteOCRDireccion
            ' The segmenter works on the first binarization, not on the colour original.
            segmentador.PunteroAImagen = ImageBinarizadaPrimerPuntoCorte
            res = segmentador.Segmentar
            If (res(0).Top = 0) Then
                ' si no ha segmentado la zona ocrB , se buscan los datos sin segmentar
                intCorregirDocTipoCorrecion = 7
                ' Binarizes the whole image at contrast 20 and parses it directly into
                ' ResDocIdentidad; arrOCR then holds the whole-image lines that the rotation check
                ' reads.
                ProcesarSegundoDatos_e_ICAO_SinSegmentar()
                If EstaVolteado180Grados(arrOCR) AndAlso YaVolteado = False Then
                    res_func.Codigo = EResultado.ImagenVolteada
                    oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                    oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                    Return res_func
                End If
                ' From here the image id moves from imageid3 to ImageBinarizadaPrimerPuntoCorte. The segmenter reruns on the
                ' whole-image contrast-20 binarization left in imageid3 by
                ' ProcesarSegundoDatos_e_ICAO_SinSegmentar instead of on the first cut.
                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                ImageBinarizadaPrimerPuntoCorte = imageid3
                imageid3 = 0
                segmentador.PunteroAImagen = ImageBinarizadaPrimerPuntoCorte
                res = segmentador.Segmentar
                ' After re-segmenting, an ICAO zone starting above pixel row 300 leads to code 4:
                ' a second unsegmented reading with the ICAO glyph minimum lowered by 2. Otherwise
                ' the split data/ICAO binarization is read at once, and its outcome picks the next
                ' code.
                If res(0).Top < 300 Then
                    intCorregirDocTipoCorrecion = 4
                Else
                    ' Parses into a fresh record and merges it; the dark flag is then cleared so
                    ' the next ICAO attempts use the light variant.
                    res_func = ProcesarDatosOscuro_ICAOClaro()
                    TerceroIcaoOscuro = False
                    ' Mobile captures always continue with code 3, the whole-card re-read with
                    ' contrast 10 for the data and 100 for the ICAO zone; scans choose by
                    ' confidence.
                    If glProcesarArchivosdeMovil = True Then
                        intCorregirDocTipoCorrecion = 3
                    Else
                        ' Example: document-number confidence 50, town confidence 0, birthplace
                        ' confidence 40 and birth-province confidence 90 give code 6, the
                        ' contrast-100 data retry. With birth-province confidence 95 instead, the
                        ' code is 7.
                        If ResDocIdentidad.NumeroDocumentoConfianza = 0 _
                        OrElse (ResDocIdentidad.NumeroDocumentoConfianza = 50 _
                        AndAlso ResDocIdentidad.LocalidadConfianza = 0) _
                        Then
                            If ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
                                intCorregirDocTipoCorrecion = 6
                            Else
                                intCorregirDocTipoCorrecion = 7
                            End If
                        Else
                            intCorregirDocTipoCorrecion = 7
                        End If
                    End If
                End If
            Else
                ' Usual path: the ICAO zone was found, so the two zones are binarized and read
                ' separately and the validation sets the correction code.
                res_func = ProcesarPrimeroSegmentadonuevo()

            End If
            ' Stops on ErrorImagen or a failed parse. The images are released here because the
            ' common exit at the end of the function is not reached.
            If res_func.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                Return res_func
            End If
            ' Code 0 means the first reading validated, so only the address is retried, up to four
            ' times, stopping once DomicilioConfianza reaches 100. The first two attempts binarize
            ' the whole image at contrast 10 (codes 0 and 3). The last two use contrast 20 (code
            ' 2) and the taller address band.
            If intCorregirDocTipoCorrecion = 0 Then
                If ResDocIdentidad.DomicilioConfianza < 100 Then
                    res_func = ProcesarDireccion(True)
                End If
                If ResDocIdentidad.DomicilioConfianza < 100 Then
                    intCorregirDocTipoCorrecion = 3
                    res_func = ProcesarDireccion(True)
                End If
                If ResDocIdentidad.DomicilioConfianza < 100 Then
                    UltimaDireccion = True
                    intCorregirDocTipoCorrecion = 2
                    res_func = ProcesarDireccion(True)
                End If
                If ResDocIdentidad.DomicilioConfianza < 100 Then
                    UltimaDireccion = True
                    intCorregirDocTipoCorrecion = 2
                    res_func = ProcesarDireccion(True)
                End If
                ' This path returns without the retry dispatch and the second-reading stage below.
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                Return res_func
            End If

            ' The first-pass working image is no longer needed, because every retry clones the
            ' original again.
            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
            ' Code 11 from the first validation means the text looks upside down, so the caller is
            ' told to rotate the image.
            If intCorregirDocTipoCorrecion = 11 Then
                res_func.Codigo = EResultado.ImagenVolteada
                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                Return res_func
            End If
            DebugPrintDatos("eDNI Primera Lectura")
            ' Each code runs one retry with its own binarization. Most cases parse into
            ' SegundoDocIdentidad and merge only fields that score at least as high, so
            ' ResDocIdentidad changes only where the retry does as well. Case 4 parses straight
            ' into ResDocIdentidad instead.
            Select Case intCorregirDocTipoCorrecion
                Case 1
                    ' Case 1 re-reads the ICAO zone with the light binarization. The flag is set
                    ' back to True afterwards, so later ICAO retries start from the dark one.
                    TerceroIcaoOscuro = False
                    res_func = ProcesarSegundoICAO()
                    TerceroIcaoOscuro = True
                Case 2
                    res_func = ProcesarSegundoDatos()
                Case 3
                    ' Case 3 is the whole-card re-read with split contrast; the light flag then
                    ' applies to the following ICAO attempts.
                    res_func = ProcesarSegundoDatos_e_ICAO()
                    TerceroIcaoOscuro = False
                Case 4
                    ' Case 4 lowers the glyph minimum that HacerOcrCompleto uses before the
                    ' unsegmented re-read, for example from 16 to 14.
                    intMinAnchoFuenteOCR = intMinAnchoFuenteOCR - 2
                    res_func = ProcesarSegundoDatos_e_ICAO_SinSegmentar()
                Case 5
                    ' Case 5 reads the whole image once. Its contrast depends on TerceroIcaoOscuro
                    ' as it stands here: none if True, 40 if False.
                    res_func = ProcesarTerceroNulos_e_ICAO()
                    TerceroIcaoOscuro = False
                Case 6
                    ' Case 6 is a data-only retry; BinarizarSegundoDatos150 sees code 6 and uses
                    ' contrast 100.
                    res_func = ProcesarSegundoDatos_150()
                Case 7
                    res_func = ProcesarDatosOscuro_ICAOClaro()
                    TerceroIcaoOscuro = False
                ' Case 8 re-reads the ICAO zone dark, then the data zone at contrast 50, because
                ' code 8 is not 6. res_func ends up holding the data retry's result.
                Case 8
                    TerceroIcaoOscuro = True
                    res_func = ProcesarSegundoICAO()
                    TerceroIcaoOscuro = False
                    res_func = ProcesarSegundoDatos_150()
                Case 9
                    ' Case 9 reads the image unsegmented at contrast 20 and merges through
                    ' SegundoDocIdentidad like the segmented retries.
                    ProcesarDatos_e_ICAO_SinSegmentar_DobleLectura()
                    TerceroIcaoOscuro = False

            End Select
            ' ErrorOCR, which the data OCR returns when it reads nothing, does not end the call;
            ' any other failure does.
            If res_func.Codigo <> EResultado.Correcto AndAlso res_func.Codigo <> EResultado.ErrorOCR Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Return res_func
            End If
            ' Code 10 is set when a data retry produced fewer than 4 lines; one more data pass at
            ' contrast 50 follows.
            If intCorregirDocTipoCorrecion = 10 Then
                res_func = ProcesarSegundoDatos_150()
            End If
            ' From here on the call reports Correcto even if a later retry fails; only an
            ' exception, handled in the Catch, can still change it.
            res_func.Codigo = EResultado.Correcto
            DebugPrintDatos("eDNI Seguda Lectura")
            ' Only-number mode runs up to three ICAO re-reads, then a whole-image pass that merges
            ' no data fields. Each step runs only while NumeroDocumentoConfianza is still below
            ' 100.
            If glObtenerObtenerSoloNumeroDocumento Then
                If ResDocIdentidad.NumeroDocumentoConfianza < 100 Then
                    ' The ICAO attempts run dark, then light, then light again, each reading the
                    ' res(0) quadrant from a fresh clone.
                    TerceroIcaoOscuro = True

                    res_func = ProcesarSegundoICAO()
                    If ResDocIdentidad.NumeroDocumentoConfianza < 100 Then
                        TerceroIcaoOscuro = False
                        res_func = ProcesarSegundoICAO()
                    End If
                    If ResDocIdentidad.NumeroDocumentoConfianza < 100 Then
                        res_func = ProcesarSegundoICAO()
                    End If

                    If ResDocIdentidad.NumeroDocumentoConfianza < 100 Then
                        NoProcesarDatosTercera = True
                        ProcesarTerceroNulos_e_ICAO()
                    End If

                End If

            Else

                ' Full mode: weak ICAO fields are re-read with a binarization chosen by the
                ' current code, then the data fields, then the ICAO fields once more, and finally
                ' the address. For example, after code 1 (light ICAO) the next ICAO attempt is
                ' dark, and after 8 or 3 it is light.
                If ICAO_CampoNuloOrIndiceConfianzaBajo() Then
                    If intCorregirDocTipoCorrecion = 1 Then
                        TerceroIcaoOscuro = True
                        res_func = ProcesarSegundoICAO()

                    ElseIf intCorregirDocTipoCorrecion = 8 OrElse intCorregirDocTipoCorrecion = 3 Then
                        TerceroIcaoOscuro = False
                        res_func = ProcesarSegundoICAO()
                    ElseIf intCorregirDocTipoCorrecion = 5 Then
                        res_func = ProcesarSegundoICAO()
                    ElseIf intCorregirDocTipoCorrecion = 7 Then
                        NoProcesarDatosTercera = True
                        ProcesarTerceroNulos_e_ICAO()
                    Else
                        ProcesarTerceroNulos_e_ICAO()
                    End If
                End If

                ' Data re-read chosen by code. After 2 it is the contrast-50 data pass. After 6 it
                ' is the plain data pass, at contrast 10 unless segundointentobinarizarIcao is
                ' set. Any other code uses the whole-image pass.
                If Datos_CampoNuloOrIndiceConfianzaBajo() Then
                    If intCorregirDocTipoCorrecion = 2 Then
                        res_func = ProcesarSegundoDatos_150()
                    ElseIf intCorregirDocTipoCorrecion = 6 Then
                        res_func = ProcesarSegundoDatos()
                    Else
                        ProcesarTerceroNulos_e_ICAO()
                    End If
                    DebugPrintDatos("eDNI Tercera Lectura")
                End If
                ' Last ICAO attempt. Codes 1 and 7 switch segundointentobinarizarIcao on, and
                ' nothing later in the call switches it off; codes 3, 5 and 8 use the whole-image
                ' pass with data merging suppressed.
                If ICAO_CampoNuloOrIndiceConfianzaBajo() Then

                    If intCorregirDocTipoCorrecion = 1 Then
                        segundointentobinarizarIcao = True
                        TerceroIcaoOscuro = False
                        res_func = ProcesarSegundoICAO()
                    ElseIf intCorregirDocTipoCorrecion = 8 OrElse intCorregirDocTipoCorrecion = 3 Then
                        NoProcesarDatosTercera = True
                        ProcesarTerceroNulos_e_ICAO()
                    ElseIf intCorregirDocTipoCorrecion = 5 Then
                        NoProcesarDatosTercera = True
                        ProcesarTerceroNulos_e_ICAO()
                    ElseIf intCorregirDocTipoCorrecion = 7 Then
                        segundointentobinarizarIcao = True
                        TerceroIcaoOscuro = True
                        res_func = ProcesarSegundoICAO()
                    Else
                        TerceroIcaoOscuro = False
                        res_func = ProcesarSegundoICAO()
                    End If
                End If


                ' Two final address attempts. Code 2 becomes 3, so BinarizarDireccion uses
                ' contrast 10 instead of 20. On the second attempt, code 3 becomes 4 (contrast
                ' 110) and the taller band is used. Other codes keep their own contrast, for
                ' example 9 uses 150.
                If ResDocIdentidad.DomicilioConfianza < 100 Then
                    If intCorregirDocTipoCorrecion = 2 Then intCorregirDocTipoCorrecion = 3

                    res_func = ProcesarDireccion(True)
                End If
                If ResDocIdentidad.DomicilioConfianza < 100 Then
                    If intCorregirDocTipoCorrecion = 3 Then intCorregirDocTipoCorrecion = 4
                    UltimaDireccion = True
                    res_func = ProcesarDireccion(True)
                End If
            End If

            ' Defaults the country to ESP with full confidence when no reading produced a country
            ' code.
            If String.IsNullOrEmpty(ResDocIdentidad.CodigoPais) Then
                ResDocIdentidad.CodigoPais = "ESP"
                ResDocIdentidad.CodigoPaisConfianza = 100
                ResDocIdentidad.Nacion = "ESPAÑA"
            End If

        Catch ex As Exception
            res_func = New Resultado
            res_func.Codigo = EResultado.ErrorOCR
            res_func.Texto = ex.Message
        End Try
        ' Reached both after normal completion and after a caught exception, which is reported as
        ' ErrorOCR with its message. The ROI lives on oGdPictureImaging, so it is reset to keep it
        ' from restricting the next GdPicture call.
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        Return res_func
    End Function
    ''' <summary>
    ''' Makes the first binarized clone of the whole card, which is used for segmentation and the
    ''' rotation check. An image id of 0 is rejected with ErrorImagen. IsNothing is always False for
    ''' an Integer, so the = Nothing test (0) is the one that applies.
    ''' </summary>
    Private Function BinarizarImagenPrimerPuntoCorte() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        If IsNothing(ImageOriginalColor) OrElse ImageOriginalColor = Nothing Then
            resBin.Codigo = EResultado.ErrorImagen
            resBin.Texto = "No ha pasado ninguna imagen del reverso de un eDNI, para ser leída por OCR en la función Obtener_Datos_eDni_CaraB"
            Return resBin
        End If
        ' Clears any ROI left by an earlier GdPicture call so that the binarization covers the
        ' whole image.
        oGdPictureImaging.ResetROI()
        ImageBinarizadaPrimerPuntoCorte = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        ' Only the clone is checked. On failure, the id stored above is still released by the
        ' caller.
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If
        ' Mobile captures get local-threshold Sauvola binarization; scans get GdPicture's
        ' automatic bitonal reduction.
        If glProcesarArchivosdeMovil = True Then
            Dim res As Boolean = oGdPictureImaging.ConvertTo1BppSauvola(ImageBinarizadaPrimerPuntoCorte, 1)
        Else
            oGdPictureImaging.FxBlackNWhite(ImageBinarizadaPrimerPuntoCorte, BitonalReduction.BitonalReductionAutomatic)
        End If

        Return resBin
    End Function
    ''' <summary>
    ''' Variant of the first binarization that raises contrast by 80 before the automatic
    ''' black-and-white reduction. Like the method above, it stores its clone in
    ''' ImageBinarizadaPrimerPuntoCorte.
    ''' </summary>
    Private Function BinarizarImagenPrimerPuntoCorte_DOS() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        If IsNothing(ImageOriginalColor) OrElse ImageOriginalColor = Nothing Then
            resBin.Codigo = EResultado.ErrorImagen
            resBin.Texto = "No ha pasado ninguna imagen del reverso de un eDNI, para ser leída por OCR en la función Obtener_Datos_eDni_CaraB"
            Return resBin
        End If
        oGdPictureImaging.ResetROI()
        ImageBinarizadaPrimerPuntoCorte = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If
        oGdPictureImaging.SetContrast(ImageBinarizadaPrimerPuntoCorte, 80)
        oGdPictureImaging.FxBlackNWhite(ImageBinarizadaPrimerPuntoCorte, BitonalReduction.BitonalReductionAutomatic)
        Return resBin
    End Function

    ''' <summary>
    ''' Earlier first pass. It binarizes the data and ICAO zones into one image, reads the address
    ''' from it, then the ICAO and data zones, and lets ValidarPrimeroSegmentadoNuevo pick the code.
    ''' </summary>
    Private Function ProcesarPrimeroSegmentado() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0
        res_func = BinarizarPrimeroSegmentado()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        ProcesarDireccion()
        res_func = HacerOcrSoloICAO()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        ' 20 flags a missing ICAO reading. The += below lets a missing data reading add 21 on top,
        ' so 41 means both failed.
        If arrOCRICAO Is Nothing Then intCorregirDocTipoCorrecion = 20
        res_func = HacerOcrSoloDatosEnArrayDatos()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        ' Reached when cleaning discarded every data line; an all-blank data OCR has already
        ' returned ErrorOCR above.
        If arrOCRDatos Is Nothing Then intCorregirDocTipoCorrecion += 21


        res_func = ValidarPrimeroSegmentadoNuevo()
        Return res_func
    End Function
    ''' <summary>
    ''' Current first pass. The ICAO zone is binarized and read before the data zone, because the
    ''' data binarization replaces imageid3. The data zone then gets its own Sauvola binarization,
    ''' the address is read from that image straight into ResDocIdentidad, and the data lines
    ''' follow.
    ''' </summary>
    Private Function ProcesarPrimeroSegmentadonuevo() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0
        res_func = BinarizarPrimeroICAO()
        res_func = HacerOcrSoloICAO()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        ' Fewer than 2 ICAO lines counts as a missing reading. Example: one line read gives code
        ' 20; if the data reading is also unusable, 21 is added for 41, which
        ' ValidarPrimeroSegmentadoNuevo turns into 4.
        If arrOCRICAO Is Nothing OrElse arrOCRICAO.Length < 2 Then intCorregirDocTipoCorrecion = 20
        ' Para leer solo el numero del DNI
        If glObtenerObtenerSoloNumeroDocumento Then
            res_func = ValidarPrimeroSegmentadoSoloNumDoc()
            Return res_func
        End If
        res_func = BinarizarPrimeroSegmentadonuevo()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        ProcesarDireccionPrimeraPasada()
        res_func = HacerOcrSoloDatosEnArrayDatos()
        ' An empty data OCR (ErrorOCR) is not fatal here. arrOCRDatos is then Nothing, so
        ' ArrOcrDatos_NoValido adds 21.
        If res_func.Codigo <> EResultado.Correcto AndAlso res_func.Codigo <> EResultado.ErrorOCR Then Return res_func
        If ArrOcrDatos_NoValido() Then intCorregirDocTipoCorrecion += 21  ' 21 para la segunda vuelta
        res_func = ValidarPrimeroSegmentadoNuevo() : Return res_func
    End Function
    ''' <summary>
    ''' A data reading is unusable when it is missing, has fewer than 4 lines, or has more than 3
    ''' lines containing '/'. Example: 5 lines of which 4 contain '/' gives True; 3 clean lines also
    ''' give True.
    ''' </summary>
    Public Function ArrOcrDatos_NoValido() As Boolean
        Dim nocambio As Boolean = False
        If arrOCRDatos Is Nothing OrElse arrOCRDatos.Length < 4 Then Return True
        If ArrOcrDatos_NoValido_Contrabarras() Then nocambio = True : Return True
        Return nocambio
    End Function
    ''' <summary>
    ''' Counts lines containing '/' and returns True as soon as the count passes 3. Nothing gives
    ''' False, so the callers that care test for Nothing first.
    ''' </summary>
    Public Function ArrOcrDatos_NoValido_Contrabarras() As Boolean
        Dim nocambio As Boolean = False
        Dim num As Integer = 0
        If arrOCRDatos Is Nothing Then nocambio = False : Return nocambio
        For i As Integer = 0 To arrOCRDatos.GetUpperBound(0)
            If arrOCRDatos(i).Contains("/") Then num += 1
            If num > 3 Then nocambio = True : Return True
        Next
        Return nocambio
    End Function
    ''' <summary>
    ''' True when the reading is mostly fragments: at least one line is shorter than 5 characters
    ''' and fewer than 2 lines have 5 or more. Example: lengths 2, 3, 10 and 1 give 3 short lines
    ''' and 4-3=1 below 2, so True; lengths 10, 12, 3 and 2 leave 2 long lines, so False.
    ''' </summary>
    Public Function ArrOcrDatos_NoValido_Sucio() As Boolean
        Dim nocambio As Boolean = False
        Dim num As Integer = 0
        If arrOCRDatos Is Nothing Then nocambio = False : Return nocambio
        For i As Integer = 0 To arrOCRDatos.GetUpperBound(0)
            If arrOCRDatos(i).Length < 5 Then num += 1
        Next
        If arrOCRDatos.Length - num < 2 AndAlso num > 0 Then nocambio = True
        Return nocambio
    End Function

    ''' <summary>
    ''' Older single-image pass: one combined binarization, one whole-image OCR, and
    ''' ValidarPrimeroSegmentado on the resulting lines.
    ''' </summary>
    Private Function ProcesarPrimeroSegmentadoAnterior() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        res_func = BinarizarPrimeroSegmentado()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        res_func = HacerOcrCompleto()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        res_func = ValidarPrimeroSegmentado()
        Return res_func
    End Function
    ''' <summary>
    ''' ICAO re-read with Sauvola that parses straight into ResDocIdentidad instead of a scratch
    ''' record, and then runs TomaDecisiones and the support-number confidence there. Its only
    ''' caller is the code-20 branch, where the first ICAO reading was missing. The flag is on only
    ''' for the binarization and is cleared before the OCR.
    ''' </summary>
    Private Function ProcesarSegundoICAOPrimerDNI() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        segundointentobinarizarIcao = True
        res_func = BinarizarPrimeroICAO()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        segundointentobinarizarIcao = False
        res_func = HacerOcrSoloICAO()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(ResDocIdentidad)
        res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDniB_ICAO(arrOCRICAO)
        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(ResDocIdentidad)
        tomadesiciones.TomaDecisiones()
        tomadesiciones.AsignarNumeroSoporteConfianza()
        Return res_func
    End Function
    ''' <summary>
    ''' Binarizes only the band from res(0).Top to the bottom edge of a fresh clone, across the full
    ''' width. Example: an image 1000 pixels high with Top 700 gives a band 1000-700-1 = 299 pixels
    ''' high. The data area above keeps its colour pixels.
    ''' </summary>
    Private Function BinarizarPrimeroICAO() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.SetROI(0, res(0).Top, oGdPictureImaging.GetWidth(imageid3), oGdPictureImaging.GetHeight(imageid3) - res(0).Top - 1)
        ' Sauvola on the second attempt; otherwise contrast 30 followed by the automatic bitonal
        ' reduction.
        If segundointentobinarizarIcao = True Then
            oGdPictureImaging.ConvertTo1BppSauvola(imageid3, 1)
        Else
            oGdPictureImaging.SetContrast(imageid3, 30)
            oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        End If
        ' Deskews inside the ICAO ROI, then clears it so HacerOcrSoloICAO can set the exact
        ' quadrant.
        oGdPictureImaging.AutoDeskew(imageid3)
        oGdPictureImaging.ResetROI()
        Return resBin
    End Function
    ''' <summary>
    ''' Binarizes only the data area, from the top of a fresh clone down to res(0).Top, with
    ''' Sauvola; the ICAO band below stays in colour.
    ''' </summary>
    Private Function BinarizarPrimeroSegmentadonuevo() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.SetROI(0, 0, oGdPictureImaging.GetWidth(imageid3), res(0).Top)
        oGdPictureImaging.ConvertTo1BppSauvola(imageid3, 0.8)
        oGdPictureImaging.AutoDeskew(imageid3)
        oGdPictureImaging.ResetROI()
        Return resBin
    End Function
    ''' <summary>
    ''' Binarizes both areas of one clone with different settings: Sauvola above res(0).Top, and
    ''' contrast 40 plus the automatic reduction below it. Each area is deskewed under its own ROI.
    ''' </summary>
    Private Function BinarizarPrimeroSegmentado() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.SetROI(0, 0, oGdPictureImaging.GetWidth(imageid3), res(0).Top)
        oGdPictureImaging.ConvertTo1BppSauvola(imageid3, 0.8)
        oGdPictureImaging.AutoDeskew(imageid3)
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.SetROI(0, res(0).Top, oGdPictureImaging.GetWidth(imageid3), oGdPictureImaging.GetHeight(imageid3) - res(0).Top - 1)

        oGdPictureImaging.SetContrast(imageid3, 40)
        oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        oGdPictureImaging.AutoDeskew(imageid3)
        oGdPictureImaging.ResetROI()
        Return resBin
    End Function
    ''' <summary>
    ''' Older validation. It parses the whole-image lines into ResDocIdentidad, turns the
    ''' confidences into a correction code through a first-match ElseIf chain, and then adjusts that
    ''' code from the ICAO fields. Branches that return early skip the adjustment.
    ''' </summary>
    Private Function ValidarPrimeroSegmentado() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(ResDocIdentidad)
        ' No parse is made when arrOCR is missing or has 6 or fewer lines, or when
        ' ArrayOCRDesectructurado holds and ArrayOCRDesestructCompletoeDni30 returns Correcto. The
        ' code then comes from the rotation check and from where '<' lines appear.
        If (arrOCR Is Nothing OrElse arrOCR.Length <= 6) OrElse (ArrayOCRDesectructurado(arrOCR) AndAlso ArrayOCRDesestructCompletoeDni30(arrOCR) = EResultado.Correcto) Then
            If Not arrOCR Is Nothing AndAlso EstaVolteado180Grados(arrOCR) AndAlso YaVolteado = False Then
                intCorregirDocTipoCorrecion = 11
                Return res_func
            End If

            ' The default is 4, the unsegmented re-read. A '<' in the first line, or fewer than 3
            ' ICAO lines, gives 3, or 7 when only one line was read; a '<' in the second line
            ' gives 7.
            intCorregirDocTipoCorrecion = 4
            If Not arrOCR Is Nothing AndAlso (class_geteDNI30ObtenerDatos.NumeroLineasIcao_DNI(arrOCR) < 3 OrElse arrOCR(0).Contains("<")) Then
                If arrOCR.Length = 1 Then
                    intCorregirDocTipoCorrecion = 7
                Else
                    intCorregirDocTipoCorrecion = 3
                End If
            ElseIf Not arrOCR Is Nothing AndAlso (class_geteDNI30ObtenerDatos.NumeroLineasIcao_DNI(arrOCR) < 3 OrElse arrOCR(1).Contains("<")) Then
                intCorregirDocTipoCorrecion = 7
            End If
            Return res_func
        End If
        ' NoleerDomicilio False lets the address be parsed together with the other fields.
        class_geteDNI30ObtenerDatos.NoleerDomicilio = False
        res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B(arrOCR)

        If res_func.Codigo <> EResultado.Correcto Then Return res_func

        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(ResDocIdentidad)
        res_func = tomadesiciones.TomaDecisiones()
        ' The first matching condition wins. Example: town confidence 0, birthplace 40 and both
        ' province confidences 80 give code 6, which then goes through the ICAO adjustment below.
        If ResDocIdentidad.LocalidadConfianza = 0 AndAlso ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaConfianza < 95 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            intCorregirDocTipoCorrecion = 6
        ElseIf (ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 9 AndAlso ResDocIdentidad.Localidad.Contains("/")) Then
            intCorregirDocTipoCorrecion = 9
            Return res_func
        ElseIf (ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 9 AndAlso ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza <= 50) Then
            intCorregirDocTipoCorrecion = 5
            Return res_func
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 13 Then
            intCorregirDocTipoCorrecion = 3
            Return res_func
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 10 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.Localidad) AndAlso ResDocIdentidad.Localidad.Contains(vbCr) Then
            intCorregirDocTipoCorrecion = 6
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.Localidad) AndAlso arrOCR.Length = 7 Then
            intCorregirDocTipoCorrecion = 6
            Return res_func
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.Provincia) OrElse String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse String.IsNullOrEmpty(ResDocIdentidad.Localidad) Then
            If arrOCR.Length = 7 Then
                intMinAnchoFuenteOCR_SoloDatos -= 2
                intMinAnchoFuenteOCR_Direccion -= 2
                intCorregirDocTipoCorrecion = 6
            Else
                intCorregirDocTipoCorrecion = 2
            End If
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.Domicilio) OrElse String.IsNullOrEmpty(ResDocIdentidad.NombrePadres) Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.Domicilio.Contains("        ") Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.Domicilio.Contains("/") AndAlso ResDocIdentidad.NombrePadres.Contains("/") Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.LocalidadConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.Localidad.Replace(vbNewLine, " ")) Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.LugarNacimientoConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.LugarNacimiento.Replace(vbNewLine, " ")) Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.Localidad.Contains("H") Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.ProvinciaConfianza < 95 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            intCorregirDocTipoCorrecion = 3
            Return res_func
        ElseIf ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza = 100 AndAlso ResDocIdentidad.NombrePadresConfianza <= 75 AndAlso ResDocIdentidad.LocalidadConfianza <= 50 Then
            intCorregirDocTipoCorrecion = 5
            Return res_func
        ElseIf ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza = 100 Then
            intCorregirDocTipoCorrecion = 7
            Return res_func
        ElseIf ResDocIdentidad.ProvinciaConfianza < 80 AndAlso ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.DomicilioConfianza <= 25 AndAlso ResDocIdentidad.NumeroSoporteConfianza <= 90 And glObtenerNumeroSoporteconConfianza Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.ProvinciaConfianza < 95 OrElse ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            intCorregirDocTipoCorrecion = 2
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) AndAlso arrOCR.Length = 8 Then
            intCorregirDocTipoCorrecion = 9
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso EsCadenaBasuraConocidaLocalidad(ResDocIdentidad.LugarNacimiento) Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.LugarNacimientoConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.LugarNacimiento) Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.DomicilioConfianza <= 25 AndAlso arrOCR.Length = 9 Then
            intCorregirDocTipoCorrecion = 6
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.DomicilioConfianza <= 25 Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.DomicilioConfianza = 100 AndAlso arrOCR.Length = 9 AndAlso ResDocIdentidad.Localidad.Contains(" ") Then
            If ResDocIdentidad.NumeroSoporteConfianza < 100 AndAlso glObtenerNumeroSoporteconConfianza Then
                intCorregirDocTipoCorrecion = 2
            Else
                intCorregirDocTipoCorrecion = 6
            End If
        ElseIf arrOCR.Length = 8 Then
            intCorregirDocTipoCorrecion = 2
        End If
        ' ICAO adjustment. More than 3 ICAO lines add one, for example 2 becomes 3. A document
        ' number under 90 leads to 5, 8 or +1. Otherwise the expiry and birth dates, the surnames
        ' and the support number decide.
        If class_geteDNI30ObtenerDatos.NumeroLineasIcao_DNI(arrOCR) > 3 Then
            intCorregirDocTipoCorrecion += 1
        ElseIf ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
            If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) AndAlso arrOCR.Length > 8 Then
                intCorregirDocTipoCorrecion = 5
            ElseIf intCorregirDocTipoCorrecion = 2 AndAlso ResDocIdentidad.LocalidadConfianza < 100 AndAlso ResDocIdentidad.LocalidadConfianza > 0 AndAlso ResDocIdentidad.LugarNacimientoConfianza < 100 Then
                intCorregirDocTipoCorrecion = 8
            ElseIf intCorregirDocTipoCorrecion = 6 AndAlso ResDocIdentidad.NumeroDocumentoConfianza = 0 Then
                intCorregirDocTipoCorrecion = 8
            Else
                intCorregirDocTipoCorrecion += 1
            End If
        Else
            ' Example: code 2 from the chain, document number 95 and expiry confidence 80 give 8,
            ' which re-reads the ICAO zone dark and then the data zone at contrast 50.
            If intCorregirDocTipoCorrecion = 2 AndAlso (String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse ResDocIdentidad.FechaCaducidadConfianza < 90) Then
                intCorregirDocTipoCorrecion = 8
            ElseIf ResDocIdentidad.LugarNacimientoConfianza = 50 AndAlso (String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse
            ResDocIdentidad.FechaCaducidadConfianza < 75 OrElse _
            String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse _
            ResDocIdentidad.FechaNacimientoConfianza <= 75 _
            ) Then
                intCorregirDocTipoCorrecion = 9
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse ResDocIdentidad.FechaCaducidadConfianza < 90 OrElse String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse ResDocIdentidad.FechaNacimientoConfianza < 90 Then
                ' Weak dates with no data problem (code 0) give 1, the light ICAO re-read;
                ' together with a data problem they give 8.
                If intCorregirDocTipoCorrecion > 0 Then
                    intCorregirDocTipoCorrecion = 8
                Else
                    intCorregirDocTipoCorrecion = 1
                End If
            Else
                ' With all dates fine, one remaining weak item adds 1. For example, 0 becomes 1
                ' when both surnames are empty or at 50 or less.
                If (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) OrElse ResDocIdentidad.NombreApellidoPrimeroConfianza <= 50) AndAlso (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) OrElse ResDocIdentidad.NombreApellidoSegundoConfianza <= 50) Then

                    intCorregirDocTipoCorrecion += 1
                ElseIf String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse (ResDocIdentidad.FechaNacimientoConfianza <= 90 AndAlso arrOCR.Length >= 8 AndAlso arrOCR(7).Contains("/")) Then
                    intCorregirDocTipoCorrecion += 1
                ElseIf ResDocIdentidad.NumeroSoporteConfianza < 50 AndAlso glObtenerNumeroSoporteconConfianza Then
                    intCorregirDocTipoCorrecion += 1
                End If

            End If
        End If
        Return res_func
    End Function

    ''' <summary>
    ''' Turns the first pass into a correction code. The markers are handled first: 41 becomes 4,
    ''' while 21 and 20 read the failed zone again at once and return. Only a first pass with both
    ''' zones read reaches the parse and the confidence chain below.
    ''' </summary>
    Private Function ValidarPrimeroSegmentadoNuevo() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(ResDocIdentidad)
        ' Checked first, so a rotated reading returns 11 whichever marker is set.
        If Not arrOCR Is Nothing AndAlso EstaVolteado180Grados(arrOCR) AndAlso YaVolteado = False Then
            intCorregirDocTipoCorrecion = 11
            Return res_func
        End If
        If intCorregirDocTipoCorrecion = 41 Then
            intCorregirDocTipoCorrecion = 4

            Return res_func

        End If
        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(ResDocIdentidad)
        ' Data unusable, ICAO read. The ICAO lines are parsed into ResDocIdentidad and validated
        ' from base 2. If no ICAO problem raised the code, the data zone is re-read straight into
        ' ResDocIdentidad and ValidarPrimeroSegmentadoDatos decides: 1 or less becomes 0, anything
        ' higher becomes 2. Example: number 95, dates 95, surnames 80 and support 60 leave 2; a
        ' clean data re-read then leaves 1, which becomes 0.
        If intCorregirDocTipoCorrecion = 21 Then
            res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDniB_ICAO(arrOCRICAO)
            intCorregirDocTipoCorrecion = 2
            res_func = ValidarPrimeroSegmentadoICAO()
            If intCorregirDocTipoCorrecion = 2 Then
                res_func = ProcesarSegundoDatosPrimera()
                intCorregirDocTipoCorrecion = 0

                res_func = ValidarPrimeroSegmentadoDatos()
                If intCorregirDocTipoCorrecion <= 1 Then
                    intCorregirDocTipoCorrecion = 0
                Else
                    intCorregirDocTipoCorrecion = 2
                End If

            End If
            Return res_func


        ElseIf intCorregirDocTipoCorrecion = 20 Then
            intCorregirDocTipoCorrecion = 1
            res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B_SoloDatos(arrOCRDatos)
            res_func = tomadesiciones.TomaDecisionesSoloDatoseDni30()
            tomadesiciones.AsignarDomicilioConfianza()
            res_func = ValidarPrimeroSegmentadoDatos()

            If intCorregirDocTipoCorrecion = 1 Then
                res_func = ProcesarSegundoICAOPrimerDNI()
                intCorregirDocTipoCorrecion = 0
                res_func = ValidarPrimeroSegmentadoICAO()
                If intCorregirDocTipoCorrecion = 0 Then
                    intCorregirDocTipoCorrecion = 0
                Else
                    intCorregirDocTipoCorrecion = 1
                End If

            End If
            Return res_func
        End If
        ' The code is 0 here, because 11, 41, 21 and 20 have all returned above. The check below
        ' sees the data parse's Resultado, which replaced the ICAO one.
        If intCorregirDocTipoCorrecion < 20 Then

            res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDniB_ICAO(arrOCRICAO)
            res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B_SoloDatos(arrOCRDatos)
        End If

        If res_func.Codigo <> EResultado.Correcto Then Return res_func

        intCorregirDocTipoCorrecion = 0
        ' Decisions run on the combined ICAO and data fields before the chain reads their
        ' confidences.
        res_func = tomadesiciones.TomaDecisiones()


        ' Same first-match chain as in ValidarPrimeroSegmentado, with these differences. A town
        ' confidence of 0 gives 2 instead of 6. A missing or space-filled address also sets the
        ' flags for the lower data ROI and the taller address band. Weak parents' names give 2.
        If ResDocIdentidad.LocalidadConfianza = 0 AndAlso ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaConfianza < 95 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            intCorregirDocTipoCorrecion = 2
        ElseIf (ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 9 AndAlso ResDocIdentidad.Localidad.Contains("/")) Then
            intCorregirDocTipoCorrecion = 9
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 9 AndAlso ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza <= 50 Then
            intCorregirDocTipoCorrecion = 5
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 13 Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 10 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.Localidad) AndAlso ResDocIdentidad.Localidad.Contains(vbCr) Then
            intCorregirDocTipoCorrecion = 6
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.Localidad) AndAlso arrOCR.Length = 7 Then
            intCorregirDocTipoCorrecion = 6
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.Provincia) OrElse String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse String.IsNullOrEmpty(ResDocIdentidad.Localidad) Then
            If arrOCR.Length = 7 Then
                intMinAnchoFuenteOCR_SoloDatos -= 2
                intMinAnchoFuenteOCR_Direccion -= 2
                intCorregirDocTipoCorrecion = 6
            Else
                intCorregirDocTipoCorrecion = 2
            End If
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.Domicilio) OrElse String.IsNullOrEmpty(ResDocIdentidad.NombrePadres) Then
            intCorregirDocTipoCorrecion = 2
            ' Moves the later data ROI down and enlarges the address band for the retries that
            ' follow.
            ErrorDireccionMasAbajo = True
            UltimaDireccion = True
        ElseIf ResDocIdentidad.Domicilio.Contains("        ") Then
            intCorregirDocTipoCorrecion = 2
            ErrorDireccionMasAbajo = True
            UltimaDireccion = True
        ElseIf ResDocIdentidad.Domicilio.Contains("/") AndAlso ResDocIdentidad.NombrePadres.Contains("/") Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.LocalidadConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.Localidad.Replace(vbNewLine, " ")) Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.LugarNacimientoConfianza = 0 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.LugarNacimiento.Replace(vbNewLine, " ")) Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.LugarNacimientoConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.LugarNacimiento.Replace(vbNewLine, " ")) Then
            intCorregirDocTipoCorrecion = 6

        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.Localidad.Contains("H") Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.ProvinciaConfianza < 95 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            intCorregirDocTipoCorrecion = 3
            Return res_func
        ElseIf ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza = 100 AndAlso ResDocIdentidad.NombrePadresConfianza <= 75 AndAlso ResDocIdentidad.LocalidadConfianza <= 50 Then
            intCorregirDocTipoCorrecion = 5
            Return res_func
        ElseIf ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza = 100 Then
            intCorregirDocTipoCorrecion = 6
        ElseIf ResDocIdentidad.ProvinciaConfianza < 80 AndAlso ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.DomicilioConfianza <= 25 AndAlso ResDocIdentidad.NumeroSoporteConfianza <= 90 And glObtenerNumeroSoporteconConfianza Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.ProvinciaConfianza < 95 OrElse ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            intCorregirDocTipoCorrecion = 2
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) AndAlso arrOCR.Length = 8 Then
            intCorregirDocTipoCorrecion = 9
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso EsCadenaBasuraConocidaLocalidad(ResDocIdentidad.LugarNacimiento) Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.LugarNacimientoConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.LugarNacimiento) Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.DomicilioConfianza <= 25 AndAlso arrOCR.Length = 9 Then
            intCorregirDocTipoCorrecion = 6
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.DomicilioConfianza <= 25 Then
            intCorregirDocTipoCorrecion = 2

        ElseIf ResDocIdentidad.NombrePadresConfianza < 75 Then
            intCorregirDocTipoCorrecion = 2
        End If
        ' ICAO lines are counted in arrOCRICAO only, unlike the older validation, which counts
        ' them in the whole-image lines.
        If class_geteDNI30ObtenerDatos.NumeroLineasIcao_DNI(arrOCRICAO) > 3 Then
            intCorregirDocTipoCorrecion += 1
        ElseIf ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
            If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) AndAlso arrOCR.Length > 7 Then
                intCorregirDocTipoCorrecion = 5
            ElseIf intCorregirDocTipoCorrecion = 2 AndAlso ResDocIdentidad.LocalidadConfianza < 100 AndAlso ResDocIdentidad.LocalidadConfianza > 0 AndAlso ResDocIdentidad.LugarNacimientoConfianza < 100 Then
                intCorregirDocTipoCorrecion = 8
            ElseIf intCorregirDocTipoCorrecion = 6 AndAlso ResDocIdentidad.NumeroDocumentoConfianza = 0 Then
                intCorregirDocTipoCorrecion = 8
            Else
                intCorregirDocTipoCorrecion += 1
            End If
        Else
            If intCorregirDocTipoCorrecion = 2 AndAlso (String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse ResDocIdentidad.FechaCaducidadConfianza < 90) Then
                intCorregirDocTipoCorrecion = 8
            ElseIf ResDocIdentidad.LugarNacimientoConfianza = 50 AndAlso (String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse
            ResDocIdentidad.FechaCaducidadConfianza < 75 OrElse _
            String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse _
            ResDocIdentidad.FechaNacimientoConfianza <= 75 _
            ) Then
                ' Birthplace at 50 with weak dates: an address also at 50 selects 7, the
                ' dark-data/light-ICAO whole re-read; otherwise the code is 9.
                If ResDocIdentidad.DomicilioConfianza = 50 Then
                    intCorregirDocTipoCorrecion = 7
                Else
                    intCorregirDocTipoCorrecion = 9
                End If
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse ResDocIdentidad.FechaCaducidadConfianza < 90 OrElse String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse ResDocIdentidad.FechaNacimientoConfianza < 90 Then
                If intCorregirDocTipoCorrecion > 0 Then
                    intCorregirDocTipoCorrecion = 8
                Else
                    intCorregirDocTipoCorrecion = 1
                End If
            Else
                If (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) OrElse ResDocIdentidad.NombreApellidoPrimeroConfianza <= 50) AndAlso (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) OrElse ResDocIdentidad.NombreApellidoSegundoConfianza <= 50) Then
                    ' Both surnames weak with the document number at exactly 90 returns 5, the
                    ' whole-image retry, with no further change.
                    If ResDocIdentidad.NumeroDocumentoConfianza = 90 Then
                        intCorregirDocTipoCorrecion = 5
                        Return res_func
                    Else
                        intCorregirDocTipoCorrecion += 1
                    End If


                ElseIf String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse (ResDocIdentidad.FechaNacimientoConfianza <= 90 AndAlso arrOCR.Length >= 8 AndAlso arrOCR(7).Contains("/")) Then
                    intCorregirDocTipoCorrecion += 1
                ElseIf ResDocIdentidad.NumeroSoporteConfianza <= 50 AndAlso glObtenerNumeroSoporteconConfianza Then
                    intCorregirDocTipoCorrecion += 1
                End If

            End If
        End If

        Return res_func
    End Function
    ''' <summary>
    ''' OCRs imageid3 under the active ROI. Each caller's binarization leaves the ROI reset, so this
    ''' is the whole image. The text is split on carriage returns and cleaned.
    ''' </summary>
    Private Function HacerOcrCompleto() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        ' Starts as a one-element array holding Nothing, so an OCR that returns only whitespace
        ' leaves arrOCR not Nothing but of length 1.
        ReDim arrOCR(0)
        Dim textoFile As String = String.Empty
        res_func = OCRDoc(imageid3, textoFile, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿Í()", GdPicture9.OCRContext.OCRContextDocument, 0)
        If Not String.IsNullOrEmpty(textoFile.Trim) Then
            arrOCR = textoFile.Split(Chr(13))
            arrOCR = LimpiarArrayOCR_eDniB(arrOCR)
            DebugPrintOCR("OCR Completo")
        End If
        Return res_func
    End Function

    ''' <summary>
    ''' OCRs the exact res(0) quadrant of imageid3 with the ICAO character set, which has no Í or
    ''' parentheses. Unlike the data OCR, a blank result is still split and cleaned; the callers
    ''' test arrOCRICAO for Nothing afterwards.
    ''' </summary>
    Private Function HacerOcrSoloICAO() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        Dim textoFile As String = String.Empty
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.SetROI(res(0).Left, res(0).Top, res(0).Width, res(0).Height)

        res_func = OCRDoc(imageid3, textoFile, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", GdPicture9.OCRContext.OCRContextDocument, 0)
        arrOCR = textoFile.Split(Chr(13))
        arrOCR = LimpiarArrayOCR_eDniB(arrOCR)
        ' Both arrays get the same cleaned lines here, and arrOCR may later grow with the data
        ' lines.
        arrOCRICAO = arrOCR

        DebugPrintOCRICAO("OCR ICAO")
        Return res_func
    End Function
    ''' <summary>
    ''' Reads the right three quarters of the data area: from x = width/4 to 5 pixels short of the
    ''' right edge, and from the top down to res(0).Top. Example: width 1000 gives x 250 and width
    ''' 745. The local arrOCRDatos hides the field, so only arrOCR and the code can change: cleaning
    ''' to Nothing sets 10, otherwise the lines are appended to arrOCR.
    ''' </summary>
    Private Function HacerOcrSoloDatos() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        Dim arrOCRDatos() As String
        Dim TextoFileDatosEnterios As String = String.Empty
        Dim TercerTercioIzquierd As Integer
        TercerTercioIzquierd = CInt(oGdPictureImaging.GetWidth(imageid3) / 4)
        '1) Voy a arreglar con el primer punto de corte
        oGdPictureImaging.ResetROI()

        oGdPictureImaging.SetROI(TercerTercioIzquierd, 0, oGdPictureImaging.GetWidth(imageid3) - TercerTercioIzquierd - 5, res(0).Top)
        res_func = OCRDoc(imageid3, TextoFileDatosEnterios, 2, intMinAnchoFuenteOCR_SoloDatos, intMaxAltoFuenteOCR_SoloDatos, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿Í()", GdPicture9.OCRContext.OCRContextDocument, 0)

        oGdPictureImaging.ResetROI()
        If Not String.IsNullOrEmpty(TextoFileDatosEnterios.Trim) Then
            arrOCRDatos = TextoFileDatosEnterios.Split(Chr(13))
            arrOCRDatos = LimpiarArrayOCR_eDniB(arrOCRDatos)
            If arrOCRDatos Is Nothing Then
                intCorregirDocTipoCorrecion = 10
                Return res_func
            End If
            arrOCR = AnnadirArrayOCRLineasICAO_DniB(arrOCR, arrOCRDatos)
        End If
        Return res_func
    End Function
    ''' <summary>
    ''' Reads the data block into arrOCRDatos and appends it to arrOCR. The block is the right three
    ''' quarters of the card, from just above a fraction of res(1).Height down to 2 pixels above the
    ''' ICAO zone.
    ''' </summary>
    Private Function HacerOcrSoloDatosEnArrayDatos() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        Dim primerterminoverticalCorte As Integer
        Dim arrDatos() As String
        Dim TextoFileDatosEnterios As String = String.Empty
        Dim primerterminohorizontalCorte As Integer
        primerterminoverticalCorte = Int(res(1).Height / 6)
        ' The fraction sets where the data starts: height/6 for images under 300 DPI, /5 after
        ' ErrorDireccionMasAbajo, /5.4 otherwise. Example: res(1).Height 540 at 300 DPI gives 100,
        ' so the ROI starts at y 95; with Top 700 it is 700-100-2 = 598 pixels high.
        If glImagenA_DPIOriginales < 300 Then
            primerterminoverticalCorte = Int(res(1).Height / 6)
        ElseIf ErrorDireccionMasAbajo = True Then
            primerterminoverticalCorte = Int(res(1).Height / 5)
        Else
            primerterminoverticalCorte = Int(res(1).Height / 5.4)
        End If

        ' CInt rounds, for example 1001/4 = 250.25 gives 250, and the ROI below is then 1001-250-5
        ' = 746 pixels wide.
        primerterminohorizontalCorte = CInt(oGdPictureImaging.GetWidth(imageid3) / 4)

        '1) Voy a arreglar con el primer punto de corte
        oGdPictureImaging.ResetROI()

        oGdPictureImaging.SetROI(primerterminohorizontalCorte, primerterminoverticalCorte - 5, oGdPictureImaging.GetWidth(imageid3) - primerterminohorizontalCorte - 5, res(0).Top - primerterminoverticalCorte - 2)


        res_func = OCRDoc(imageid3, TextoFileDatosEnterios, 2, intMinAnchoFuenteOCR_SoloDatos, intMaxAltoFuenteOCR_SoloDatos, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿()--", GdPicture9.OCRContext.OCRContextDocument, 0)
        oGdPictureImaging.ResetROI()
        If Not String.IsNullOrEmpty(TextoFileDatosEnterios.Trim) Then
            arrDatos = TextoFileDatosEnterios.Split(Chr(13))
            arrDatos = LimpiarArrayOCR_eDniB(arrDatos)
            arrOCRDatos = arrDatos
            ' Data lines are appended only when there is an ICAO array to append them to;
            ' arrOCRDatos is kept either way.
            If Not arrDatos Is Nothing AndAlso Not arrOCR Is Nothing Then
                arrOCR = AnnadirArrayOCRLineasICAO_DniB(arrOCR, arrDatos)
            End If
            DebugPrintOCRDatos("OCR DATOS")
        Else
            ' A blank reading clears arrOCRDatos and reports ErrorOCR.
            ' ProcesarPrimeroSegmentadonuevo and the main dispatch tolerate this result; the other
            ' callers return on it.
            arrOCRDatos = Nothing
            res_func.Codigo = EResultado.ErrorOCR
        End If
        Return res_func
    End Function

    ''' <summary>
    ''' Reads the address band into arrOCRDireccion, with the hyphen in the character set and the
    ''' address glyph minimum. The band is anchored at the image origin, res(1).Width wide and a
    ''' fraction of res(1).Height tall.
    ''' </summary>
    Private Function HacerOcrSoloDatosConGuion() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        Dim primerterminoverticalCorte As Integer
        Dim primerterminohorizontalCorte As Integer
        Dim TextoFileDatosEnterios As String = String.Empty

        '1) Voy a arreglar con el primer punto de corte
        oGdPictureImaging.ResetROI()
        ' Taller band for the last attempts, and slightly taller again below 300 DPI. Example:
        ' res(1).Height 540 gives 120 (4.5) or 117 (4.6) with UltimaDireccion, and 112 (4.8) or
        ' 108 (5) without.
        If UltimaDireccion Then

            If glImagenA_DPIOriginales < 300 Then
                oGdPictureImaging.SetROI(0, 0, res(1).Width, Int(res(1).Height / 4.5))

            Else


                oGdPictureImaging.SetROI(0, 0, res(1).Width, Int(res(1).Height / 4.6))

            End If
        Else

            If glImagenA_DPIOriginales < 300 Then
                oGdPictureImaging.SetROI(0, 0, res(1).Width, Int(res(1).Height / 4.8))
            Else

                oGdPictureImaging.SetROI(0, 0, res(1).Width, Int(res(1).Height / 5))

            End If

        End If


        res_func = OCRDoc(imageid3, TextoFileDatosEnterios, 2, intMinAnchoFuenteOCR_Direccion, intMaxAltoFuenteOCR_SoloDatos, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789Í()-", GdPicture9.OCRContext.OCRContextDocument, 0)
        arrOCRDireccion = TextoFileDatosEnterios.Split(Chr(13))
        arrOCRDireccion = LimpiarArrayOCR_eDniB(arrOCRDireccion)
        ' If cleaning left nothing, the same ROI is read once more with a minimum width 2 below
        ' the data minimum, for example 14 when that is 16.
        If arrOCRDireccion Is Nothing Then
            Dim intMinAnchoFuenteOCR_Direccion_RELEC As Integer = intMinAnchoFuenteOCR_SoloDatos - 2
            res_func = OCRDoc(imageid3, TextoFileDatosEnterios, 2, intMinAnchoFuenteOCR_Direccion_RELEC, intMaxAltoFuenteOCR_SoloDatos, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789Í()-", GdPicture9.OCRContext.OCRContextDocument, 0)
            arrOCRDireccion = TextoFileDatosEnterios.Split(Chr(13))
            arrOCRDireccion = LimpiarArrayOCR_eDniB(arrOCRDireccion)

        End If

        oGdPictureImaging.ResetROI()
        DebugPrintOCRDireccion("OCR direccion")
        Return res_func
    End Function
    ''' <summary>
    ''' Re-reads the ICAO quadrant with the variant chosen by TerceroIcaoOscuro and
    ''' segundointentobinarizarIcao, parses it into a fresh SegundoDocIdentidad and decides its
    ''' document number there. In full mode the support-number confidence is set and
    ''' DecidirMejoresCamposICAO merges into ResDocIdentidad; in only-number mode no merge happens
    ''' in this method.
    ''' </summary>
    Private Function ProcesarSegundoICAO() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        res_func = BinarizarSegundoICAO()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        res_func = HacerOcrSoloICAO()
        ' A missing ICAO reading returns with the current Resultado and leaves ResDocIdentidad
        ' unchanged.
        If res_func.Codigo <> EResultado.Correcto OrElse arrOCRICAO Is Nothing Then Return res_func
        SegundoDocIdentidad = New ntnDocumentoIdentidad()
        ' The fresh record takes the document type of the main one.
        SegundoDocIdentidad.TipoDeDocumento = ResDocIdentidad.TipoDeDocumento
        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(SegundoDocIdentidad)
        res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDniB_ICAO(arrOCRICAO)
        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(SegundoDocIdentidad)
        tomadesiciones.DecidirEntreNumerosDNI()
        If Not glObtenerObtenerSoloNumeroDocumento Then
            tomadesiciones.AsignarNumeroSoporteConfianza()
            DecidirMejoresCamposICAO()
        End If
        Return res_func
    End Function
    ''' <summary>
    ''' Binarizes the exact res(0) rectangle of a fresh clone, not the whole band below its Top. The
    ''' dark variant gives eDNI40 cards Sauvola and others contrast 160. The light variant uses
    ''' contrast and brightness -5 on the second attempt and the plain automatic reduction
    ''' otherwise. The ROI stays set after deskewing, and HacerOcrSoloICAO resets it.
    ''' </summary>
    Private Function BinarizarSegundoICAO() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.SetROI(res(0).Left, res(0).Top, res(0).Width, res(0).Height)
        If TerceroIcaoOscuro Then
            If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI40 Then
                oGdPictureImaging.ConvertTo1BppSauvola(imageid3, 1)
            Else
                oGdPictureImaging.SetContrast(imageid3, 160)
                oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
            End If
        Else
            If segundointentobinarizarIcao Then
                oGdPictureImaging.SetContrast(imageid3, -5)
                oGdPictureImaging.SetBrightness(imageid3, -5)
                oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)

            Else
                oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
            End If
        End If
        oGdPictureImaging.AutoDeskew(imageid3)
        Return resBin
    End Function
    ''' <summary>
    ''' Data retry that leaves the address to a separate step. The data area is rebinarized, read,
    ''' parsed into a fresh record and merged by DecidirMejoresCamposDatos(True); the address is
    ''' then read from the same image and merged by ProcesarDireccion. Fewer than 4 data lines set
    ''' code 10 and stop the retry.
    ''' </summary>
    Private Function ProcesarSegundoDatos() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        res_func = BinarizarSegundoDatos()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        res_func = HacerOcrSoloDatosEnArrayDatos()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        If arrOCRDatos Is Nothing OrElse arrOCRDatos.Length < 4 Then
            intCorregirDocTipoCorrecion = 10
            Return res_func
        End If
        SegundoDocIdentidad = New ntnDocumentoIdentidad()
        SegundoDocIdentidad.TipoDeDocumento = ResDocIdentidad.TipoDeDocumento
        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(SegundoDocIdentidad)
        res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B_SoloDatos(arrOCRDatos)
        DecidirMejoresCamposDatos(True)
        ' Without rebinarizing, ProcesarDireccion reads the address band from the data
        ' binarization in imageid3.
        ProcesarDireccion()
        Return res_func
    End Function
    ''' <summary>
    ''' Re-read used by the code-21 branch, where the first data reading was unusable. It uses the
    ''' varied binarization of BinarizarSegundoDatos, with the flag on for that call only. The
    ''' result is parsed straight into ResDocIdentidad with TomaDecisionesSoloDatoseDni30, and the
    ''' address merge follows.
    ''' </summary>
    Private Function ProcesarSegundoDatosPrimera() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        segundointentobinarizarIcao = True
        res_func = BinarizarSegundoDatos()
        segundointentobinarizarIcao = False
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        res_func = HacerOcrSoloDatosEnArrayDatos()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        If arrOCRDatos Is Nothing OrElse arrOCRDatos.Length < 4 Then
            intCorregirDocTipoCorrecion = 10
            Return res_func
        End If

        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(ResDocIdentidad)
        res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B_SoloDatos(arrOCRDatos)
        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(ResDocIdentidad)
        res_func = tomadesiciones.TomaDecisionesSoloDatoseDni30()
        ProcesarDireccion()
        Return res_func
    End Function
    ''' <summary>
    ''' Binarizes the data area above res(0).Top. On a second attempt the contrast depends on the
    ''' previous data reading: 20 if none was read, 85 for more than three '/' lines, 40 for mostly
    ''' fragments, 90 otherwise. First attempts use contrast 10. It has to run before the new OCR
    ''' overwrites arrOCRDatos.
    ''' </summary>
    Private Function BinarizarSegundoDatos() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If
        Dim terceratecio As Integer
        terceratecio = CInt(oGdPictureImaging.GetWidth(imageid3) / 4)

        oGdPictureImaging.ResetROI()

        oGdPictureImaging.SetROI(0, 0, oGdPictureImaging.GetWidth(imageid3), res(0).Top)
        If segundointentobinarizarIcao Then
            If arrOCRDatos Is Nothing Then
                oGdPictureImaging.SetContrast(imageid3, 20)
            ElseIf ArrOcrDatos_NoValido_Contrabarras() Then
                oGdPictureImaging.SetContrast(imageid3, 85)
            ElseIf ArrOcrDatos_NoValido_Sucio() Then
                If glProcesarArchivosdeMovil = False Then
                    ' For scans the data glyph minimum drops by 2; the reduction lasts until the
                    ' next call of Obtener_Datos_eDni30_CaraB reloads the font sizes.
                    intMinAnchoFuenteOCR_SoloDatos -= 2
                End If
                oGdPictureImaging.SetContrast(imageid3, 40)

            Else
                oGdPictureImaging.SetContrast(imageid3, 90)
            End If
            oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)

        Else
            oGdPictureImaging.SetContrast(imageid3, 10)
            oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        End If
        oGdPictureImaging.AutoDeskew(imageid3)
        oGdPictureImaging.ResetROI()
        Return resBin
    End Function
    ''' <summary>
    ''' Whole-card retry with split binarization: data at contrast 10, ICAO at 100, one OCR of
    ''' everything. The result is parsed with the address into a fresh record, then the data fields,
    ''' including the address, and the ICAO fields are merged.
    ''' </summary>
    Private Function ProcesarSegundoDatos_e_ICAO() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        res_func = BinarizarSegundoDatos_eICAO()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        res_func = HacerOcrCompleto()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        SegundoDocIdentidad = New ntnDocumentoIdentidad()
        SegundoDocIdentidad.TipoDeDocumento = ResDocIdentidad.TipoDeDocumento
        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(SegundoDocIdentidad)
        class_geteDNI30ObtenerDatos.NoleerDomicilio = False
        res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B(arrOCR)
        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(SegundoDocIdentidad)
        ' Data fields are merged before DecidirEntreNumerosDNI runs on the fresh record and before
        ' the ICAO merge compares its document number.
        DecidirMejoresCamposDatos(False)
        tomadesiciones.DecidirEntreNumerosDNI()
        tomadesiciones.AsignarNumeroSoporteConfianza()
        DecidirMejoresCamposICAO()
        Return res_func
    End Function
    ''' <summary>
    ''' Two ROIs on one clone: the data ROI is Top-1 pixels high from the top edge, and the ICAO ROI
    ''' starts at row Top and runs to the bottom. Each is deskewed on its own.
    ''' </summary>
    Private Function BinarizarSegundoDatos_eICAO() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.SetROI(0, 0, oGdPictureImaging.GetWidth(imageid3), res(0).Top - 1)
        oGdPictureImaging.SetContrast(imageid3, 10)
        oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        oGdPictureImaging.AutoDeskew(imageid3)
        oGdPictureImaging.ResetROI()

        oGdPictureImaging.SetROI(0, res(0).Top, oGdPictureImaging.GetWidth(imageid3), oGdPictureImaging.GetHeight(imageid3) - res(0).Top - 1)
        oGdPictureImaging.SetContrast(imageid3, 100)
        oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        oGdPictureImaging.AutoDeskew(imageid3)
        oGdPictureImaging.ResetROI()
        Return resBin
    End Function
    ''' <summary>
    ''' Whole-image retry with a single binarization, parsed with the address into a fresh record. A
    ''' failed parse stops before any merge. NoProcesarDatosTercera skips the data merge, and
    ''' only-number mode skips the support number and the ICAO merge.
    ''' </summary>
    Private Function ProcesarTerceroNulos_e_ICAO() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto

        res_func = BinarizarTerceroNulos_e_ICAO()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        res_func = HacerOcrCompleto()

        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        SegundoDocIdentidad = New ntnDocumentoIdentidad()
        SegundoDocIdentidad.TipoDeDocumento = ResDocIdentidad.TipoDeDocumento

        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(SegundoDocIdentidad)
        class_geteDNI30ObtenerDatos.NoleerDomicilio = False
        res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B(arrOCR)
        If res_func.Codigo <> EResultado.Correcto Then
            Return res_func
        End If
        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(SegundoDocIdentidad)
        If Not NoProcesarDatosTercera Then
            DecidirMejoresCamposDatos(False)
        End If
        tomadesiciones.DecidirEntreNumerosDNI()
        If Not glObtenerObtenerSoloNumeroDocumento Then
            tomadesiciones.AsignarNumeroSoporteConfianza()
            DecidirMejoresCamposICAO()
        End If
        Return res_func
    End Function
    ''' <summary>
    ''' Whole image, no ROI. Before the automatic reduction it applies contrast 160 for code 6, 40
    ''' when TerceroIcaoOscuro is False, and nothing otherwise. Example: code 7 with the dark flag
    ''' set gets no contrast change.
    ''' </summary>
    Private Function BinarizarTerceroNulos_e_ICAO() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If
        oGdPictureImaging.ResetROI()
        If intCorregirDocTipoCorrecion = 6 Then
            oGdPictureImaging.SetContrast(imageid3, 160)
        ElseIf TerceroIcaoOscuro = False Then
            oGdPictureImaging.SetContrast(imageid3, 40)
        End If
        oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        oGdPictureImaging.AutoDeskew(imageid3)
        Return resBin
    End Function
    ''' <summary>
    ''' Data retry over the area above res(0).Top. arrOCR must hold at least 3 lines after the data
    ''' lines are appended, or code 11 is set and nothing is merged. The address is merged
    ''' afterwards by ProcesarDireccion from the same image.
    ''' </summary>
    Private Function ProcesarSegundoDatos_150() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        res_func = BinarizarSegundoDatos150()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        res_func = HacerOcrSoloDatosEnArrayDatos()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        If arrOCR Is Nothing Then
            intCorregirDocTipoCorrecion = 11
            Return res_func
        End If
        If arrOCR.Length < 3 Then
            intCorregirDocTipoCorrecion = 11
            Return res_func
        End If
        SegundoDocIdentidad = New ntnDocumentoIdentidad()
        SegundoDocIdentidad.TipoDeDocumento = ResDocIdentidad.TipoDeDocumento
        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(SegundoDocIdentidad)
        ' The data lines are parsed without the address, which ProcesarDireccion handles below.
        class_geteDNI30ObtenerDatos.NoleerDomicilio = True
        res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B_SoloDatos(arrOCRDatos)

        DecidirMejoresCamposDatos(True)
        ProcesarDireccion()
        Return res_func
    End Function
    ''' <summary>
    ''' Code 6 gets contrast 100 and every other code 50, applied only to the data area above
    ''' res(0).Top.
    ''' </summary>
    Private Function BinarizarSegundoDatos150() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If

        oGdPictureImaging.ResetROI()


        oGdPictureImaging.SetROI(0, 0, oGdPictureImaging.GetWidth(imageid3), res(0).Top)
        If intCorregirDocTipoCorrecion = 6 Then
            oGdPictureImaging.SetContrast(imageid3, 100)
            oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        Else
            oGdPictureImaging.SetContrast(imageid3, 50)
            oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        End If
        oGdPictureImaging.AutoDeskew(imageid3)
        oGdPictureImaging.ResetROI()
        Return resBin
    End Function
    ''' <summary>
    ''' First-pass address reading, parsed straight into ResDocIdentidad with no comparison. Without
    ''' Binnariar it reads whatever is in imageid3; at its one call that is the data-area
    ''' binarization.
    ''' </summary>
    Private Function ProcesarDireccionPrimeraPasada(Optional ByVal Binnariar As Boolean = False) As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        If Binnariar Then
            res_func = BinarizarDireccion()
            If res_func.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Return res_func
            End If
        End If
        res_func = HacerOcrSoloDatosConGuion()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        ' Nothing is parsed when no address lines survived cleaning.
        If Not IsNothing(arrOCRDireccion) Then
            Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(ResDocIdentidad)
            res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B_Direccion(arrOCRDireccion)
            If res_func.Codigo <> EResultado.Correcto Then
                Return res_func
            End If
        End If
        If Binnariar Then
            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        End If
        Return res_func
    End Function
    ''' <summary>
    ''' Reads the address into a fresh record and copies it into ResDocIdentidad in four cases. The
    ''' new address is taken when it is at least as confident while the current one is below 100, or
    ''' when the current one is empty. It is also taken when it is at least as confident and
    ''' contains '-', or when both are at 100 but the new text differs and is longer. AndAlso binds
    ''' tighter than OrElse, which is what makes these four separate alternatives.
    ''' </summary>
    Private Function ProcesarDireccion(Optional ByVal Binnariar As Boolean = False) As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        If Binnariar Then
            res_func = BinarizarDireccion()
            If res_func.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Return res_func
            End If
        End If
        res_func = HacerOcrSoloDatosConGuion()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        If Not IsNothing(arrOCRDireccion) Then
            SegundoDocIdentidad = New ntnDocumentoIdentidad()
            SegundoDocIdentidad.TipoDeDocumento = ResDocIdentidad.TipoDeDocumento
            Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(SegundoDocIdentidad)
            res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B_Direccion(arrOCRDireccion)
            If res_func.Codigo <> EResultado.Correcto Then
                Return res_func
            End If
            ' AsignarDomicilioConfianza scores the fresh record before the comparison below.
            Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(SegundoDocIdentidad)
            tomadesiciones.AsignarDomicilioConfianza()
            If ResDocIdentidad.DomicilioConfianza < 100 AndAlso SegundoDocIdentidad.DomicilioConfianza >= ResDocIdentidad.DomicilioConfianza OrElse _
                (String.IsNullOrEmpty(ResDocIdentidad.Domicilio) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.Domicilio)) OrElse _
                (((SegundoDocIdentidad.DomicilioConfianza >= ResDocIdentidad.DomicilioConfianza) AndAlso SegundoDocIdentidad.Domicilio.Contains("-")) OrElse _
                 (ResDocIdentidad.DomicilioConfianza = 100 AndAlso _
                  ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza AndAlso _
                  ResDocIdentidad.Domicilio <> SegundoDocIdentidad.Domicilio AndAlso _
                  SegundoDocIdentidad.Domicilio.Length > ResDocIdentidad.Domicilio.Length _
                 )
                ) _
                Then
                ' Two readings that agree, both at 90 or more, promote the confidence to 100,
                ' which ends the address retry loops. Example: the same text at 90 and 95 gives
                ' 100, while the same text at 50 and 95 is copied with 95.
                If ResDocIdentidad.Domicilio = SegundoDocIdentidad.Domicilio AndAlso ResDocIdentidad.DomicilioConfianza >= 90 AndAlso SegundoDocIdentidad.DomicilioConfianza >= 90 Then
                    ResDocIdentidad.DomicilioConfianza = 100
                Else
                    ResDocIdentidad.Domicilio = SegundoDocIdentidad.Domicilio
                    ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza
                End If
            End If
        End If
        ' The working image is released only when this method made it itself.
        If Binnariar Then
            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        End If
        Return res_func
    End Function
    ''' <summary>
    ''' Whole-image binarization for address retries, with the contrast chosen by code: 1 none, 2
    ''' gives 20, 4 gives 110, 9 gives 150, and any other code 10.
    ''' </summary>
    Private Function BinarizarDireccion() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If

        oGdPictureImaging.ResetROI()

        If intCorregirDocTipoCorrecion = 1 Then
        ElseIf intCorregirDocTipoCorrecion = 2 Then
            oGdPictureImaging.SetContrast(imageid3, 20)
        ElseIf intCorregirDocTipoCorrecion = 4 Then
            oGdPictureImaging.SetContrast(imageid3, 110)
        ElseIf intCorregirDocTipoCorrecion = 9 Then
            oGdPictureImaging.SetContrast(imageid3, 150)
        Else
            oGdPictureImaging.SetContrast(imageid3, 10)
        End If
        oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        oGdPictureImaging.AutoDeskew(imageid3)
        Return resBin
    End Function
    ''' <summary>
    ''' Whole-card retry: data area at contrast 10, and ICAO band at contrast 80 for scans or plain
    ''' for mobile. One OCR is parsed with the address into a fresh record, followed by the data and
    ''' ICAO merges. Nothing is merged when arrOCR is Nothing.
    ''' </summary>
    Private Function ProcesarDatosOscuro_ICAOClaro() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        res_func = BinarizarDatosOscuro_ICAOClaro()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        res_func = HacerOcrCompleto()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        If Not arrOCR Is Nothing Then
            SegundoDocIdentidad = New ntnDocumentoIdentidad()
            SegundoDocIdentidad.TipoDeDocumento = ResDocIdentidad.TipoDeDocumento
            Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(SegundoDocIdentidad)
            class_geteDNI30ObtenerDatos.NoleerDomicilio = False
            res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B(arrOCR)
            DecidirMejoresCamposDatos(False)

            Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(SegundoDocIdentidad)

            tomadesiciones.DecidirEntreNumerosDNI()
            tomadesiciones.AsignarNumeroSoporteConfianza()
            DecidirMejoresCamposICAO()
        End If
        Return res_func
    End Function
    Private Function BinarizarDatosOscuro_ICAOClaro() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.SetROI(0, 0, oGdPictureImaging.GetWidth(imageid3), res(0).Top)
        ' Mobile captures skip the data deskew and the contrast step on the ICAO band.
        If glProcesarArchivosdeMovil Then
            oGdPictureImaging.SetContrast(imageid3, 10)
            oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        Else
            oGdPictureImaging.SetContrast(imageid3, 10)
            oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
            oGdPictureImaging.AutoDeskew(imageid3)
        End If
        oGdPictureImaging.ResetROI()


        oGdPictureImaging.SetROI(0, res(0).Top, oGdPictureImaging.GetWidth(imageid3), oGdPictureImaging.GetHeight(imageid3) - res(0).Top - 1)
        If glProcesarArchivosdeMovil = False Then oGdPictureImaging.SetContrast(imageid3, 80)
        oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        oGdPictureImaging.AutoDeskew(imageid3)
        oGdPictureImaging.ResetROI()
        Return resBin
    End Function

    ''' <summary>
    ''' Merges SegundoDocIdentidad's data fields into ResDocIdentidad one field at a time. A field
    ''' moves only when the current one is empty or below its threshold, and the new text passes a
    ''' format check and scores at least as high once the matching Asignar method has scored the
    ''' fresh record. For birthplace and town the kept text is also written back to the fresh
    ''' record. SinDomicilio leaves the address to ProcesarDireccion.
    ''' </summary>
    Private Sub DecidirMejoresCamposDatos(ByVal SinDomicilio As Boolean)
        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(SegundoDocIdentidad)

        ' Birthplace is compared when the texts differ and the new one is not empty, or the
        ' current one is. VB string <> treats Nothing and an empty string as equal.
        If ResDocIdentidad.LugarNacimiento <> SegundoDocIdentidad.LugarNacimiento AndAlso (String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) OrElse Not String.IsNullOrEmpty(SegundoDocIdentidad.LugarNacimiento)) Then
            tomadesiciones.AsignarLugarNacimientoConfianza()
            ' A 45 also replaces a 50 here. A new birthplace that is a key of
            ' Diccionarios.Provincias with confidence under 90 is rejected and the current value
            ' kept. Example: current 50, new 45, letters only and not a province key, so the new
            ' value is taken.
            If ResDocIdentidad.LugarNacimientoConfianza <= SegundoDocIdentidad.LugarNacimientoConfianza OrElse (ResDocIdentidad.LugarNacimientoConfianza = 50 AndAlso SegundoDocIdentidad.LugarNacimientoConfianza = 45) Then
                If EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.LugarNacimiento) Then
                    If Diccionarios.Provincias.ExisteClave(SegundoDocIdentidad.LugarNacimiento) AndAlso SegundoDocIdentidad.LugarNacimientoConfianza < 90 Then
                        SegundoDocIdentidad.LugarNacimiento = ResDocIdentidad.LugarNacimiento
                        SegundoDocIdentidad.LugarNacimientoConfianza = ResDocIdentidad.LugarNacimientoConfianza
                    Else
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
        ' Town: only below 95, and the new text must be letters only unless the current one is
        ' empty. When the current value stays, only its text is written back, not its confidence.
        If ResDocIdentidad.LocalidadConfianza < 95 Then
            If String.IsNullOrEmpty(ResDocIdentidad.Localidad) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.Localidad) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.Localidad)) Then
                If ResDocIdentidad.Localidad <> SegundoDocIdentidad.Localidad Then
                    tomadesiciones.AsignarLocalidadConfianza()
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
        ' Province follows the town's rule, without the write-back.
        If ResDocIdentidad.ProvinciaConfianza < 95 Then
            If String.IsNullOrEmpty(ResDocIdentidad.Provincia) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.Provincia) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.Provincia)) Then
                If ResDocIdentidad.Provincia <> SegundoDocIdentidad.Provincia Then
                    tomadesiciones.AsignarProvinciaConfianza()
                    If ResDocIdentidad.ProvinciaConfianza <= SegundoDocIdentidad.ProvinciaConfianza Then
                        ResDocIdentidad.Provincia = SegundoDocIdentidad.Provincia
                        ResDocIdentidad.ProvinciaConfianza = SegundoDocIdentidad.ProvinciaConfianza
                    End If
                End If
            End If
        End If
        ' Birth province has no letter check. When it is taken, AsignarNacidoExtranjero runs on
        ' the fresh record and its ProvinciaNacimientoEsUnPais is copied along.
        If ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            If String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse Not String.IsNullOrEmpty(SegundoDocIdentidad.ProvinciaNacimiento) Then
                If ResDocIdentidad.ProvinciaNacimiento <> SegundoDocIdentidad.ProvinciaNacimiento Then
                    tomadesiciones.AsignarProvNacimientoConfianza()
                    If ResDocIdentidad.ProvinciaNacimientoConfianza <= SegundoDocIdentidad.ProvinciaNacimientoConfianza Then
                        ResDocIdentidad.ProvinciaNacimiento = SegundoDocIdentidad.ProvinciaNacimiento
                        ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza
                        tomadesiciones.AsignarNacidoExtranjero()
                        ResDocIdentidad.ProvinciaNacimientoEsUnPais = SegundoDocIdentidad.ProvinciaNacimientoEsUnPais
                    End If
                End If
            End If
        End If

        If Not SinDomicilio Then
            ' Address: an empty current address is always compared. Otherwise the new one must
            ' differ, be non-empty and fail EsCadenaSoloLetrasConSeparadorPadres. It is taken when
            ' at least as confident, or when the current one is under 5 characters and the new one
            ' over 5; for example 'C 1' at 80 gives way to 'CALLE MAYOR' at 60.
            If String.IsNullOrEmpty(ResDocIdentidad.Domicilio) OrElse _
                ResDocIdentidad.Domicilio <> SegundoDocIdentidad.Domicilio AndAlso _
                Not String.IsNullOrEmpty(SegundoDocIdentidad.Domicilio) AndAlso _
                Not EsCadenaSoloLetrasConSeparadorPadres(SegundoDocIdentidad.Domicilio) Then
                tomadesiciones.AsignarDomicilioConfianza()
                If ResDocIdentidad.DomicilioConfianza <= SegundoDocIdentidad.DomicilioConfianza OrElse (ResDocIdentidad.Domicilio.Length < 5 AndAlso SegundoDocIdentidad.Domicilio.Length > 5) Then
                    ResDocIdentidad.Domicilio = SegundoDocIdentidad.Domicilio
                    ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza
                End If
            End If
        End If
        'cuadrante padres
        If ResDocIdentidad.NombrePadresConfianza < 100 Then
            ' Parents' names: only below 100, and a new value must pass
            ' EsCadenaSoloLetrasConSeparadorPadres and not already be contained in the current
            ' text.
            If String.IsNullOrEmpty(ResDocIdentidad.NombrePadres) OrElse _
                 (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePadres) AndAlso _
                 Not ResDocIdentidad.NombrePadres.Contains(SegundoDocIdentidad.NombrePadres) AndAlso _
                EsCadenaSoloLetrasConSeparadorPadres(SegundoDocIdentidad.NombrePadres) _
                ) Then
                If ResDocIdentidad.NombrePadres <> SegundoDocIdentidad.NombrePadres Then
                    tomadesiciones.AsignarNombresPadresConfianza()
                    If ResDocIdentidad.NombrePadresConfianza <= SegundoDocIdentidad.NombrePadresConfianza Then
                        ResDocIdentidad.NombrePadres = SegundoDocIdentidad.NombrePadres
                        ResDocIdentidad.NombrePadresConfianza = SegundoDocIdentidad.NombrePadresConfianza
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Merges SegundoDocIdentidad's ICAO fields into ResDocIdentidad. The document number is merged
    ''' in both modes and the rest only in full mode. For names and dates, the new ICAO reading is
    ''' stored in the OCRB field and the matching Decidir helper then settles the final field on
    ''' ResDocIdentidad.
    ''' </summary>
    Private Sub DecidirMejoresCamposICAO()
        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(ResDocIdentidad)
        Dim FechasRevisadas As Boolean = False
        ' The number is taken when the current confidence is below 100, the new ICAO number is
        ' non-empty and differs from the current ICAO number, and it scores at least as high.
        If ResDocIdentidad.NumeroDocumentoConfianza < 100 AndAlso ResDocIdentidad.NumerDocumentoOCRB <> SegundoDocIdentidad.NumerDocumentoOCRB AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NumerDocumentoOCRB) AndAlso _
            ResDocIdentidad.NumeroDocumentoConfianza <= SegundoDocIdentidad.NumeroDocumentoConfianza Then
            ResDocIdentidad.NumeroDocumento = SegundoDocIdentidad.NumeroDocumento
            ResDocIdentidad.NumeroDocumentoConfianza = SegundoDocIdentidad.NumeroDocumentoConfianza
        End If
        If Not glObtenerObtenerSoloNumeroDocumento Then
            ' The final name is compared with the new ICAO text. A different text is accepted if
            ' the current ICAO text is empty or the new one is letters only.
            If ResDocIdentidad.NombrePropioConfianza < 90 AndAlso ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombrePropioCaraOCRB Then
                If String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioCaraOCRB) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombrePropioCaraOCRB)) Then
                    ResDocIdentidad.NombrePropioCaraOCRB = SegundoDocIdentidad.NombrePropioCaraOCRB
                    DecidirNombrePropio(ResDocIdentidad)
                End If
            End If
            If ResDocIdentidad.NombreApellidoPrimeroConfianza <= 90 AndAlso ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroOCRB Then
                If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroOCRB) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoPrimeroOCRB)) Then
                    ResDocIdentidad.NombreApellidoPrimeroOCRB = SegundoDocIdentidad.NombreApellidoPrimeroOCRB
                    ' In single-face processing the Bis surname is cleared before
                    ' DecidirApellidoPrimero runs.
                    If ProcesarUnaSolaCara = True Then ResDocIdentidad.NombreApellidoPrimeroBis = String.Empty
                    DecidirApellidoPrimero(ResDocIdentidad)
                End If
            End If
            If ResDocIdentidad.NombreApellidoSegundoConfianza <= 90 AndAlso ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundoOCRB Then
                If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoOCRB) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoSegundoOCRB)) Then
                    ResDocIdentidad.NombreApellidoSegundoOCRB = SegundoDocIdentidad.NombreApellidoSegundoOCRB
                    DecidirApellidoSegundo(ResDocIdentidad)
                End If
            End If
            ' Expiry date: unless the current ICAO date is empty, the new one must form a valid
            ' date through DarFormatoFeccha. For eDNI40 cards that already have an expedition
            ' date, DecidirFechaExpedYCaducidad is skipped.
            If ResDocIdentidad.FechaCaducidadConfianza <= 90 AndAlso ResDocIdentidad.FechaCaducidadOCRB <> SegundoDocIdentidad.FechaCaducidadOCRB Then
                If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidadOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidadOCRB) AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaCaducidadOCRB, True))) Then
                    ResDocIdentidad.FechaCaducidadOCRB = SegundoDocIdentidad.FechaCaducidadOCRB
                    If String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) OrElse ResDocIdentidad.TipoDeDocumento <> ntnTipoDocumento.eDNI40 Then
                        DecidirFechaExpedYCaducidad(ResDocIdentidad)
                        FechasRevisadas = True
                    End If
                End If
            End If
            If ResDocIdentidad.FechaNacimientoConfianza <= 90 AndAlso ResDocIdentidad.FechaNacimientoOCRB <> SegundoDocIdentidad.FechaNacimientoOCRB Then

                If String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimientoOCRB) AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaNacimientoOCRB, True))) Then
                    ResDocIdentidad.FechaNacimientoOCRB = SegundoDocIdentidad.FechaNacimientoOCRB
                    DecidirEntreFechasNacimiento(ResDocIdentidad)
                    FechasRevisadas = True
                End If
            End If
            ' When either date changed and both final dates parse, the expedition date is rebuilt
            ' from them for eDNI30 cards or when it is missing; LimpiarFechasNoValidas then runs
            ' on the record.
            If FechasRevisadas Then
                If Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso IsDate(ResDocIdentidad.FechaCaducidad) AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso IsDate(ResDocIdentidad.FechaNacimiento) Then
                    If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30 OrElse String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) Then
                        ArreglarFechaExpConCaducidadyNacimiento(ResDocIdentidad)
                    End If
                End If
                LimpiarFechasNoValidas(ResDocIdentidad)
            End If
            ' Sex is filled in only when no ICAO sex had been read before.
            If ResDocIdentidad.SexoConfianza < 90 AndAlso String.IsNullOrEmpty(ResDocIdentidad.SexoOCRB) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.SexoOCRB) Then
                ResDocIdentidad.SexoOCRB = SegundoDocIdentidad.SexoOCRB
                DecidirSexo(ResDocIdentidad)
            End If
            If ResDocIdentidad.NumeroSoporteConfianza < 100 AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NumeroSoporte) AndAlso ResDocIdentidad.NumeroSoporteConfianza <= SegundoDocIdentidad.NumeroSoporteConfianza Then
                ResDocIdentidad.NumeroSoporte = SegundoDocIdentidad.NumeroSoporte
                ResDocIdentidad.NumeroSoporteConfianza = SegundoDocIdentidad.NumeroSoporteConfianza
            End If
            ' A new ICAO country code is accepted with its confidence forced to 100 and the nation
            ' set to ESPAÑA.
            If ResDocIdentidad.CodigoPaisConfianza < 100 AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.CodigoPaisOCRB) AndAlso ResDocIdentidad.CodigoPaisConfianza <= SegundoDocIdentidad.CodigoPaisConfianza Then
                ResDocIdentidad.CodigoPais = SegundoDocIdentidad.CodigoPaisOCRB
                ResDocIdentidad.CodigoPaisConfianza = 100
                ResDocIdentidad.Nacion = "ESPAÑA"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unsegmented reading: the whole image is binarized at contrast 20, read in one OCR and parsed
    ''' straight into ResDocIdentidad without a scratch record; TomaDecisiones then settles the
    ''' fields. Its binarization stays in imageid3, which the main function adopts for
    ''' re-segmenting.
    ''' </summary>
    Private Function ProcesarSegundoDatos_e_ICAO_SinSegmentar() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        res_func = BinarizarSegundoDatos_eICAO_SinSegmentar()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        res_func = HacerOcrCompleto()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(ResDocIdentidad)
        class_geteDNI30ObtenerDatos.NoleerDomicilio = False

        res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B(arrOCR)

        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(ResDocIdentidad)
        res_func = tomadesiciones.TomaDecisiones()
        tomadesiciones.AsignarNumeroSoporteConfianza()
        Return res_func
    End Function
    ''' <summary>
    ''' Same binarization as the unsegmented reading, but parsed into a fresh record and merged like
    ''' the segmented retries.
    ''' </summary>
    Private Function ProcesarDatos_e_ICAO_SinSegmentar_DobleLectura() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        res_func = BinarizarSegundoDatos_eICAO_SinSegmentar()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        res_func = HacerOcrCompleto()
        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        SegundoDocIdentidad = New ntnDocumentoIdentidad()
        SegundoDocIdentidad.TipoDeDocumento = ResDocIdentidad.TipoDeDocumento
        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(SegundoDocIdentidad)
        class_geteDNI30ObtenerDatos.NoleerDomicilio = False
        res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B(arrOCR)
        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(SegundoDocIdentidad)
        DecidirMejoresCamposDatos(False)
        tomadesiciones.DecidirEntreNumerosDNI()
        tomadesiciones.AsignarNumeroSoporteConfianza()
        DecidirMejoresCamposICAO()
        Return res_func
    End Function
    ''' <summary>
    ''' Whole image, no ROI. Besides the clone, this method also checks the status after the
    ''' black-and-white step.
    ''' </summary>
    Private Function BinarizarSegundoDatos_eICAO_SinSegmentar() As Resultado
        Dim resBin As New Resultado
        resBin.Codigo = EResultado.Correcto
        oGdPictureImaging.ResetROI()
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If

        oGdPictureImaging.SetContrast(imageid3, 20)
        oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionAutomatic)
        If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
            resBin.Codigo = EResultado.ErrorImagen
            Return resBin
        End If
        Return resBin
    End Function
    ''' <summary>
    ''' Blanks the six data-zone text fields of ResDocIdentidad and leaves their confidences as they
    ''' are.
    ''' </summary>
    Private Sub InicializarCampos_Datos()
        ResDocIdentidad.LugarNacimiento = ""
        ResDocIdentidad.Localidad = ""
        ResDocIdentidad.Provincia = ""
        ResDocIdentidad.ProvinciaNacimiento = ""
        ResDocIdentidad.Domicilio = ""
        ResDocIdentidad.NombrePadres = ""
    End Sub
    ''' <summary>
    ''' Blanks the ICAO (OCRB) readings of ResDocIdentidad and leaves the final fields and
    ''' confidences.
    ''' </summary>
    Private Sub InicializarCampos_ICAO()
        ResDocIdentidad.NumerDocumentoOCRB = ""
        ResDocIdentidad.NombrePropioCaraOCRB = ""
        ResDocIdentidad.NombreApellidoPrimeroOCRB = ""
        ResDocIdentidad.NombreApellidoSegundoOCRB = ""
        ResDocIdentidad.FechaCaducidadOCRB = ""
        ResDocIdentidad.FechaNacimientoOCRB = ""
        ResDocIdentidad.SexoOCRB = ""
    End Sub

    ''' <summary>
    ''' True when the ICAO number passes ComprobarNumDoc as a national DNI or, failing that, when
    ''' the face-A number does. An empty face-A number gives False at once. If neither number
    ''' passes, DecidirEntreNumerosDNI runs and only a resulting confidence of 0 gives False.
    ''' </summary>
    Private Function ValidarNumeroCorrecto() As Boolean
        If Not ComprobarNumDoc(TipoDNIEnum.Nacional, ResDocIdentidad.NumerDocumentoOCRB, "") Then
            If String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoCaraA) Then Return False
            If Not ComprobarNumDoc(TipoDNIEnum.Nacional, ResDocIdentidad.NumerDocumentoCaraA, "") Then
                Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(ResDocIdentidad)
                tomadesiciones.DecidirEntreNumerosDNI()
                If ResDocIdentidad.NumeroDocumentoConfianza = 0 Then Return False
            End If
        End If
        Return True
    End Function

    Private Sub DebugRecorte()

    End Sub

    ''' <summary>
    ''' The debug hooks have empty bodies, so every DebugPrint call in this class does nothing.
    ''' </summary>
    Private Sub DebugPrintDatos(ByVal strTitulo As String)

    End Sub
    Private Sub DebugPrintOCR(ByVal strTitulo As String)

    End Sub
    Private Sub DebugPrintOCRDatos(ByVal strTitulo As String)

    End Sub
    Private Sub DebugPrintOCRICAO(ByVal strTitulo As String)

    End Sub
    Private Sub DebugPrintOCRDireccion(ByVal strTitulo As String)

    End Sub
    ''' <summary>
    ''' Runs TomaDecisiones and adjusts the current code from the ICAO fields: +1 for a document
    ''' number under 90, 8 for a missing or weak expiry date, 9 for a birth date at 75 or less. A
    ''' birth date under 90 gives 8 or +1, weak surnames or a doubtful birth-date line give +1, and
    ''' a weak support number gives +1. It returns TomaDecisiones' Resultado.
    ''' </summary>
    Private Function ValidarPrimeroSegmentadoICAO() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(ResDocIdentidad)
        Dim test As Resultado = tomadesiciones.TomaDecisiones()
        If ResDocIdentidad.NumeroDocumentoConfianza < 90 Then intCorregirDocTipoCorrecion += 1
        If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse _
           ResDocIdentidad.FechaCaducidadConfianza < 90 Then
            intCorregirDocTipoCorrecion = 8
            Return test

        ElseIf String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse _
               ResDocIdentidad.FechaCaducidadConfianza < 75 OrElse _
               String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse _
               ResDocIdentidad.FechaNacimientoConfianza <= 75 _
               Then
            intCorregirDocTipoCorrecion = 9
            Return test

        ElseIf String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse _
         ResDocIdentidad.FechaCaducidadConfianza < 90 OrElse _
         String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse _
         ResDocIdentidad.FechaNacimientoConfianza < 90 Then
            ' Example from base 2 with number 95, expiry 95 and birth 80: the code is above 0, so
            ' it becomes 8; from base 0 it would become 1.
            If intCorregirDocTipoCorrecion > 0 Then
                intCorregirDocTipoCorrecion = 8
            Else
                intCorregirDocTipoCorrecion += 1
            End If

            Return test
        ElseIf (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) OrElse ResDocIdentidad.NombreApellidoPrimeroConfianza <= 50) AndAlso _
              (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) OrElse ResDocIdentidad.NombreApellidoSegundoConfianza <= 50) Then
            intCorregirDocTipoCorrecion += 1
            Return test

        ElseIf String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse (ResDocIdentidad.FechaNacimientoConfianza <= 90 AndAlso arrOCR.Length >= 8 AndAlso arrOCR(7).Contains("/")) Then
            intCorregirDocTipoCorrecion += 1
            Return test

        End If
        If ResDocIdentidad.NumeroSoporteConfianza < 50 AndAlso glObtenerNumeroSoporteconConfianza Then
            intCorregirDocTipoCorrecion += 1
        End If

        Return test
    End Function
    ''' <summary>
    ''' Grades the data fields alone, starting from 1, which callers treat as fine; a missing arrOCR
    ''' also stays at 1. Higher values select a data retry: 2, 3, 5, 7 or 9. Several line-count
    ''' tests use one line fewer than in ValidarPrimeroSegmentadoNuevo: 8 for 9, 12 for 13, 9 for 10
    ''' and 6 for 7.
    ''' </summary>
    Private Function ValidarPrimeroSegmentadoDatos() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 1
        If arrOCR Is Nothing Then
            Return res_func
        End If
        If (ResDocIdentidad.LocalidadConfianza = 0 _
            AndAlso ResDocIdentidad.LugarNacimientoConfianza <= 50 _
            AndAlso ResDocIdentidad.ProvinciaConfianza < 95 _
            AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza < 95) Then
            intCorregirDocTipoCorrecion = 5

        ElseIf (ResDocIdentidad.LocalidadConfianza = 50 _
           AndAlso arrOCR.Length = 8 _
           AndAlso ResDocIdentidad.Localidad.Contains("/")) Then
            intCorregirDocTipoCorrecion = 9
        ElseIf (ResDocIdentidad.LocalidadConfianza = 50 _
                AndAlso arrOCR.Length = 8 _
                AndAlso ResDocIdentidad.LugarNacimientoConfianza <= 50 _
                AndAlso ResDocIdentidad.ProvinciaConfianza <= 50 _
                AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza <= 50) Then
            intCorregirDocTipoCorrecion = 5
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 12 Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 9 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.Localidad) AndAlso ResDocIdentidad.Localidad.Contains(vbCr) Then
            intCorregirDocTipoCorrecion = 5
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.Localidad) AndAlso arrOCR.Length = 6 Then
            intCorregirDocTipoCorrecion = 5
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.Provincia) OrElse String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse String.IsNullOrEmpty(ResDocIdentidad.Localidad) Then
            ' Seven lines with a missing province or town lower both data glyph minimums by 2 and
            ' give 7.
            If arrOCR.Length = 7 Then
                intMinAnchoFuenteOCR_SoloDatos -= 2
                intMinAnchoFuenteOCR_Direccion -= 2
                intCorregirDocTipoCorrecion = 7
            Else
                intCorregirDocTipoCorrecion = 3
            End If

        ElseIf ResDocIdentidad.LocalidadConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.Localidad.Replace(vbNewLine, " ")) Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.LugarNacimientoConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.LugarNacimiento.Replace(vbNewLine, " ")) Then
            intCorregirDocTipoCorrecion = 3

        ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.Localidad.Contains("H") Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.ProvinciaConfianza < 95 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            intCorregirDocTipoCorrecion = 3
            Return res_func
        ElseIf ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza = 100 AndAlso ResDocIdentidad.NombrePadresConfianza <= 75 AndAlso ResDocIdentidad.LocalidadConfianza <= 50 Then
            intCorregirDocTipoCorrecion = 5
            Return res_func
        ElseIf ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza = 100 Then
            intCorregirDocTipoCorrecion = 7
            Return res_func
        ElseIf ResDocIdentidad.ProvinciaConfianza < 95 OrElse ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            intCorregirDocTipoCorrecion = 3
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) AndAlso arrOCR.Length = 8 Then
            intCorregirDocTipoCorrecion = 9
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso EsCadenaBasuraConocidaLocalidad(ResDocIdentidad.LugarNacimiento) Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.LugarNacimientoConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.LugarNacimiento) Then
            intCorregirDocTipoCorrecion = 3
        ElseIf ResDocIdentidad.NombrePadresConfianza < 75 Then
            intCorregirDocTipoCorrecion = 2
        End If
        Return res_func
    End Function
    ''' <summary>
    ''' True when any ICAO-side field needs another read: a number under 90, an expiry or birth date
    ''' missing or under 90, both surnames missing or at 50 or less, or a support number under 90
    ''' when that check is on. Example: number 95, expiry 100 and birth 85 give True.
    ''' </summary>
    Private Function ICAO_CampoNuloOrIndiceConfianzaBajo() As Boolean
        Dim res_func As Boolean = False
        If ResDocIdentidad.NumeroDocumentoConfianza < 90 Then Return True
        If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse _
           ResDocIdentidad.FechaCaducidadConfianza < 90 Then Return True

        If String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse _
           ResDocIdentidad.FechaNacimientoConfianza < 90 Then Return True
        If (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) OrElse ResDocIdentidad.NombreApellidoPrimeroConfianza <= 50) AndAlso _
            (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) OrElse ResDocIdentidad.NombreApellidoSegundoConfianza <= 50) Then Return True
        If (ResDocIdentidad.NumeroSoporteConfianza < 90 AndAlso glObtenerNumeroSoporteconConfianza) Then Return True
        Return res_func
    End Function

    ''' <summary>
    ''' True when any data-side field needs another read; the first match returns. Example: every
    ''' field present and every confidence 100 except parents' names at 75 gives True, and at 76
    ''' gives False.
    ''' </summary>
    Private Function Datos_CampoNuloOrIndiceConfianzaBajo() As Boolean
        Dim res_func As Boolean = False
        If ResDocIdentidad.LocalidadConfianza = 0 OrElse _
            ResDocIdentidad.LugarNacimientoConfianza = 0 OrElse _
            ResDocIdentidad.ProvinciaConfianza < 95 OrElse _
            ResDocIdentidad.ProvinciaNacimientoConfianza < 95 _
            Then
            Return True

        ElseIf String.IsNullOrEmpty(ResDocIdentidad.Provincia) OrElse String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse _
           String.IsNullOrEmpty(ResDocIdentidad.Localidad) OrElse String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) _
           Then
            Return True

        ElseIf String.IsNullOrEmpty(ResDocIdentidad.NombrePadres) OrElse ResDocIdentidad.NombrePadresConfianza < 50 Then
            Return True
        ElseIf ResDocIdentidad.ProvinciaConfianza < 95 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            Return True
        ElseIf ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza = 100 AndAlso ResDocIdentidad.NombrePadresConfianza <= 75 AndAlso ResDocIdentidad.LocalidadConfianza <= 50 Then
            Return True

        ElseIf ResDocIdentidad.LugarNacimientoConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.LugarNacimiento) Then
            Return True
        ElseIf ResDocIdentidad.NombrePadresConfianza <= 75 Then
            Return True
        Else
            Return res_func
        End If
    End Function
    ''' <summary>
    ''' Only-number version of ValidarPrimeroSegmentadoNuevo. Its caller returns before the data
    ''' zone is read, so the code arrives as 0 or 20. After the same rotation and marker checks,
    ''' only the ICAO lines are parsed and TomaDecisionesSoloNumeroDocumento decides.
    ''' </summary>
    Private Function ValidarPrimeroSegmentadoSoloNumDoc() As Resultado
        Dim res_func As New Resultado
        res_func.Codigo = EResultado.Correcto
        Dim class_geteDNI30ObtenerDatos As New Class_eDNI30ObtenerDatos(ResDocIdentidad)
        If Not arrOCR Is Nothing AndAlso EstaVolteado180Grados(arrOCR) AndAlso YaVolteado = False Then
            intCorregirDocTipoCorrecion = 11
            Return res_func
        End If
        If intCorregirDocTipoCorrecion = 41 Then
            intCorregirDocTipoCorrecion = 4

            Return res_func

        End If
        Dim tomadesiciones As ClassDNITomaDecisiones = New ClassDNITomaDecisiones(ResDocIdentidad)
        If intCorregirDocTipoCorrecion = 21 Then
            res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDniB_ICAO(arrOCRICAO)
            intCorregirDocTipoCorrecion = 2
            res_func = ValidarPrimeroSegmentadoICAO()
            If intCorregirDocTipoCorrecion = 2 Then
                res_func = ProcesarSegundoDatosPrimera()
                intCorregirDocTipoCorrecion = 0

                res_func = ValidarPrimeroSegmentadoDatos()
                If intCorregirDocTipoCorrecion <= 1 Then
                    intCorregirDocTipoCorrecion = 0
                Else
                    intCorregirDocTipoCorrecion = 2
                End If

            End If
            Return res_func


        ElseIf intCorregirDocTipoCorrecion = 20 Then
            intCorregirDocTipoCorrecion = 1
            res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDni30B_SoloDatos(arrOCRDatos)
            res_func = tomadesiciones.TomaDecisionesSoloDatoseDni30()
            tomadesiciones.AsignarDomicilioConfianza()
            res_func = ValidarPrimeroSegmentadoDatos()

            If intCorregirDocTipoCorrecion = 1 Then
                res_func = ProcesarSegundoICAOPrimerDNI()
                intCorregirDocTipoCorrecion = 0
                res_func = ValidarPrimeroSegmentadoICAO()
                If intCorregirDocTipoCorrecion = 0 Then
                    intCorregirDocTipoCorrecion = 0
                Else
                    intCorregirDocTipoCorrecion = 1
                End If

            End If
            Return res_func
        End If

        If intCorregirDocTipoCorrecion < 20 Then
            res_func = class_geteDNI30ObtenerDatos.ObtenerDatos_eDniB_ICAO(arrOCRICAO)
        End If

        If res_func.Codigo <> EResultado.Correcto Then Return res_func
        intCorregirDocTipoCorrecion = 0

        res_func = tomadesiciones.TomaDecisionesSoloNumeroDocumento()
        ' More than 3 ICAO lines add 1. A number at 90 or less also adds 1, or gives 5 when no
        ' birthplace is known and arrOCR has more than 7 lines; the full validation uses under 90
        ' for the same test.
        If class_geteDNI30ObtenerDatos.NumeroLineasIcao_DNI(arrOCRICAO) > 3 Then
            intCorregirDocTipoCorrecion += 1
        ElseIf ResDocIdentidad.NumeroDocumentoConfianza <= 90 Then
            If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) AndAlso arrOCR.Length > 7 Then
                intCorregirDocTipoCorrecion = 5
            Else
                intCorregirDocTipoCorrecion += 1
            End If
        End If
        Return res_func
    End Function
End Class
