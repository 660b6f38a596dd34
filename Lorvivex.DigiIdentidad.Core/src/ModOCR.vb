' Reads Spanish and foreign identity cards, residence permits, driving licences and passports from
' scanned face images, using the Tesseract OCR of the shared GdPicture imaging object
' oGdPictureImaging. A typical reader clones a face image and adjusts it with contrast,
' brightness, deskew or binarisation. It then limits recognition with a region of interest and a
' character whitelist, calls OCRDoc, splits and cleans the text lines, and passes them to a
' document-specific parser that fills the ByRef ResDocIdentidad. When the text is short, lacks the
' expected ICAO lines or yields fields that fail checks, the methods retry with other settings; a
' face found upside down is reported as EResultado.ImagenVolteada, and the dispatchers then rotate
' it 180 degrees and read it again. The region of interest is held by the shared imaging object,
' not by an image, so each read must set or reset it first, and each clone must be released once
' its text has been taken.
Imports System.IO
Imports System.Text
Imports GdPicture9
Imports Lorvivex.Data.ScanSnap.Entities.Entities
Imports Lorvivex.DigiIdentidad.Core.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces

Module ModOCR

    ''' <summary>
    ''' Whitelist passed through OCRDoc as the last argument of OCRTesseractDoOCR: upper-case
    ''' letters including Ñ, Ó and Ú, digits, '&lt;' and the signs '/', '}', '!', '¡', '?' and '¿'.
    ''' It is the set used by most reads in this module, including the passport, DNI, NIE and
    ''' foreign-card readers.
    ''' </summary>
    Public Const cteCaracteresOCR As String = "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿"
    ''' <summary>
    ''' Narrower set of plain upper-case letters plus Ñ, digits, '-' and '&lt;', with no accented
    ''' vowels and no question or exclamation marks.
    ''' </summary>
    Public Const cteCaracteresOCRSinBasura As String = "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ0123456789-<"
    ''' <summary>
    ''' Upper-case set plus '/', the lower-case alphabet and accented lower-case vowels, but without
    ''' '&lt;'; ObtenerDniAntiguo reads its face A with this set so lower-case text is not
    ''' restricted to capitals.
    ''' </summary>
    Public Const cteCaracteresOCRMinusculas As String = "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789/aábcdeéfghiíjklmnñoópqrstuúvwxyz"
    ''' <summary>
    ''' Identical to cteCaracteresOCR with '-' appended, for reads where a hyphen must survive the
    ''' whitelist.
    ''' </summary>
    Public Const cteCaracteresOCR_ConGuion As String = "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿-"

    ''' <summary>
    ''' Upper-case set plus lower-case a to d, '-' and '.'.
    ''' </summary>
    Public Const cteCaracteresOCRMinusPConducir As String = "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789abcd-."


    ''' <summary>
    '''     OCR
    ''' </summary>
    ''' <param name="Dictionary"></param>
    ''' <param name="strTxtOut"></param>
    ''' <param name="pIDImagen"></param>
    Public Sub OCR(Dictionary As String, Optional strTxtOut As String = "", Optional pIDImagen As Integer = 0,
                   Optional bAvrirTxt As Boolean = True, Optional intNivelReconocimiento As Integer = 2,
                   Optional intMinAltoChar As Integer = 0, Optional intMaxAltoChar As Integer = 0,
                   Optional strCaracteresleer As String = "")
        ' Runs one OCR pass over a fixed window and writes the text to a UTF-8 file; strOCRTexto
        ' stays empty when pIDImagen is zero or negative, so in that case an empty file is written
        ' unless status 801 is reported.
        Dim strOCRTexto As String = ""
        ' A separate GdPictureImaging instance, so the ROI and Tesseract settings made here do not
        ' change the shared oGdPictureImaging used by the rest of the module.
        Dim oGdPictureImaging As New GdPictureImaging

        ' Reinit drops any settings from an earlier pass on this instance, so only the pass count,
        ' context and height limits set below apply; OCRTesseractClear at the end releases the
        ' engine again.
        oGdPictureImaging.OCRTesseractReinit()

        ' intNivelReconocimiento goes straight to the engine as its pass count; the default of 2
        ' is also the value every OCRDoc call in this module uses.
        oGdPictureImaging.OCRTesseractSetPassCount(intNivelReconocimiento)
        Dim t As Integer = 70
        Dim l As Integer = 305
        Dim w As Integer = 450
        Dim h As Integer = 485
        ' Fixed window of left 305, top 70, width 450 and height 485 pixels, so only the area from
        ' x 305 to 755 and y 70 to 555 is recognised, whatever the size of the image.
        oGdPictureImaging.SetROI(l, t, w, h)

        oGdPictureImaging.OCRTesseractSetOCRContext(OCRContext.OCRContextGlobalImage)
        ' A limit of zero or less means no limit: the minimum and maximum character heights are
        ' only set when positive, otherwise the engine keeps its state after reinit.
        If intMinAltoChar > 0 Then
            oGdPictureImaging.OCRTesseractSetMinCharHeight(intMinAltoChar)
        End If
        If intMaxAltoChar > 0 Then
            oGdPictureImaging.OCRTesseractSetMaxCharHeight(intMaxAltoChar)
        End If

        If pIDImagen > 0 Then
            ' Dictionary selects the language file, RutaMotorOCRspa is the folder that holds it,
            ' and strCaracteresleer is the whitelist of characters the engine may return.
            strOCRTexto = oGdPictureImaging.OCRTesseractDoOCR(pIDImagen, Dictionary, RutaMotorOCRspa, strCaracteresleer)
        End If

        ' Status 801 is the code this module treats as a missing dictionary; the user sees a
        ' message box and no output file is written or deleted.
        If oGdPictureImaging.GetStat = 801 Then
            MsgBox("Needed dictionary is not into the specified path! ")
        Else
            ' An empty output path falls back to ocr.txt in the folder of the running application.
            If strTxtOut = "" Then strTxtOut = My.Application.Info.DirectoryPath & "\ocr.txt"

            ' Dir returns a non-empty name only for an existing file, so Kill is reached only when
            ' there is something to delete.
            If Dir(strTxtOut) <> "" Then Kill(strTxtOut)

            Dim fs As FileStream

            fs = New FileStream(strTxtOut, FileMode.Create)

            ' Encoding.UTF8.GetBytes writes no byte-order mark, so a reader of the file has to
            ' assume UTF-8 to keep Ñ and the accented letters intact.
            Dim res() As Byte = Encoding.UTF8.GetBytes(strOCRTexto)
            fs.Write(res, 0, res.Length)

            fs.Close()

        End If

        oGdPictureImaging.OCRTesseractClear()
    End Sub
    ''' <summary>
    '''     GetDniEspPlastificado
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenerDniNiePlastificado(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer,
                                              Optional ImageIDCaraB As Integer = 0) As Resultado
        ' Reads a Spanish plastic DNI or old NIE from up to two images and decides the face of
        ' each one from its OCR text: ICAO lines mean a back, DNI markers, seven lines or fewer,
        ' or a forced DNI type mean a DNI front, anything else an NIE front. Results for the first
        ' image go into TipoDeDocumentoAnverso, those for the second into TipoDeDocumentoReverso.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Dim strOCRResulCaraA As String = ""
        Dim arrOCRCaraA() As String
        ' Both parser objects start as Nothing and are created only by the branch that needs them;
        ' the face B branches reuse them when face A already built one, so both faces go through
        ' the same parser object.
        Dim ODatosEsp As ClassDNIObtenerDatos = Nothing
        Dim oExtranjeros As Class_NIEObtenerDatos = Nothing
        Dim lID As Integer

        Try

            ' Works on a clone so the contrast and binarisation below never alter the caller's
            ' image; the clone is released before face B is cloned.
            lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

            ' GetStat reports the outcome of the last imaging call, here the clone; on failure all
            ' of face A is skipped, but face B is still attempted below with Resultado already
            ' holding ErrorImagen.
            If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                Resultado.Codigo = EResultado.ErrorImagen
                Resultado.Texto = "Error al convertir la cara A del documento. Error de memoria"
                oGdPictureImaging.ReleaseGdPictureImage(lID)
            Else

                ' Clears any region of interest left by an earlier read so the whole face is
                ' recognised.
                oGdPictureImaging.ResetROI()

                ' Single-face mode uses stretch contrast and accepts characters up to 45 pixels
                ' high; two-face mode uses a fixed contrast of 10 and caps the height at 34. Both
                ' use a minimum of 18.
                If ProcesarUnaSolaCara Then
                    oGdPictureImaging.FxStretchContrast(lID)
                    oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
                    Resultado = OCRDoc(lID, strOCRResulCaraA, 2, 18, 45, cteCaracteresOCR, OCRContext.OCRContextGlobalImage) 'Pasamos aficha ambos campos para buscar el dni
                Else
                    oGdPictureImaging.SetContrast(lID, 10)
                    oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
                    Resultado = OCRDoc(lID, strOCRResulCaraA, 2, 18, 34, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
                End If

                ' Fewer than 20 characters counts as a failed read: a fresh clone gets the other
                ' mode's preprocessing, contrast 10 in single-face mode and stretch contrast
                ' otherwise, and both modes now cap the height at 34.
                If String.IsNullOrEmpty(strOCRResulCaraA) OrElse strOCRResulCaraA.Length < 20 Then
                    ' The first processed clone is released before re-cloning, so only one clone
                    ' of face A exists at a time.
                    oGdPictureImaging.ReleaseGdPictureImage(lID)
                    lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                    oGdPictureImaging.ResetROI()
                    If ProcesarUnaSolaCara Then
                        oGdPictureImaging.SetContrast(lID, 10)
                        oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
                        Resultado = OCRDoc(lID, strOCRResulCaraA, 2, 18, 34, cteCaracteresOCR, OCRContext.OCRContextGlobalImage) 'Pasamos aficha ambos campos para buscar el dni
                    Else
                        oGdPictureImaging.FxStretchContrast(lID)
                        oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
                        Resultado = OCRDoc(lID, strOCRResulCaraA, 2, 18, 34, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
                    End If

                End If

                arrOCRCaraA = strOCRResulCaraA.Replace("IDESP", "").Split(vbCrLf)
                arrOCRCaraA = strOCRResulCaraA.Split(vbCrLf)


                ' LimpiarArrayOCR tidies the split lines before classification, while the
                ' detectors below still test the unsplit text in strOCRResulCaraA.
                arrOCRCaraA = LimpiarArrayOCR(arrOCRCaraA)

                If Not String.IsNullOrEmpty(strOCRResulCaraA) Then
                    ' ICAO lines in the raw text mean a back; the old NIE branch is chosen when
                    ' the text is not DNI-like or the caller forced NIEAntiguo, and never when
                    ' glObtenerTipoDocEspecifico is Nada, which therefore sends every back to the
                    ' DNI branch.
                    If EsCaraBPorTenerICAO(strOCRResulCaraA) Then
                        If (EsCaraDniPorOcr(strOCRResulCaraA) = False OrElse glObtenerTipoDocEspecifico = ntnTipoDocumento.NIEAntiguo) And
                           glObtenerTipoDocEspecifico <> ntnTipoDocumento.Nada Then
                            ' Old NIE back: Class_NIEObtenerDatos parses the lines and face A is
                            ' typed as NIEAntiguoCaraB.
                            oExtranjeros = New Class_NIEObtenerDatos(ResDocIdentidad)
                            Resultado = oExtranjeros.ObtenerDatos_NIEB(arrOCRCaraA)
                            ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.NIEAntiguo
                            ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.NIEAntiguoCaraB
                        Else

                            Try
                                ' The first three lines of a DNI back are expected to start with
                                ' letters; QQ or EE in the first line, or a digit or sign at the
                                ' start of one of them, triggers a second read. Fewer than three
                                ' lines, or a one-character third line, make the indexing throw,
                                ' and the empty Catch keeps the first read unchanged.
                                If (arrOCRCaraA(0).IndexOf("QQ") >= 0 OrElse arrOCRCaraA(0).IndexOf("EE") >= 0) OrElse
                                    Not EsCadenaSoloLetras(arrOCRCaraA(0).Substring(0, 1)) OrElse
                                    Not EsCadenaSoloLetras(arrOCRCaraA(1).Substring(0, 1)) OrElse
                                    Not EsCadenaSoloLetras(arrOCRCaraA(2).Substring(0, 2)) Then

                                    strOCRResulCaraA = ""
                                    ' Re-reads the same binarised clone with the minimum height
                                    ' raised from 18 to 27, so characters smaller than 27 pixels
                                    ' are ignored; strOCRResulCaraA is overwritten by this read.
                                    Resultado = OCRDoc(lID, strOCRResulCaraA, 2, 27, 34, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)

                                    Dim arrOCRCaraA2() As String = strOCRResulCaraA.Replace("IDESP", "").Split(vbCrLf)
                                    arrOCRCaraA2 = LimpiarArrayOCR(arrOCRCaraA2)

                                    ' LimpiarArrayOCRColumnaTituloDobleOCRDniB takes both the
                                    ' first and the second read, and
                                    ' LimpiarArrayOCRColumnaTituloDniB then processes the combined
                                    ' lines before parsing.
                                    arrOCRCaraA = LimpiarArrayOCRColumnaTituloDobleOCRDniB(arrOCRCaraA, arrOCRCaraA2)
                                    arrOCRCaraA = LimpiarArrayOCRColumnaTituloDniB(arrOCRCaraA)
                                End If
                            Catch ex As Exception
                            End Try

                            ' The DNI back parser receives either the first read or the merged
                            ' lines, whichever is left after the test above.
                            ODatosEsp = New ClassDNIObtenerDatos(ResDocIdentidad)

                            Resultado = ODatosEsp.ObtenerDatosDniB(arrOCRCaraA)

                            ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.DNI
                            ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.DNICaraB
                        End If
                    ElseIf EsCaraDniPorOcr(strOCRResulCaraA) Or arrOCRCaraA.GetUpperBound(0) <= 6 Or
                           glObtenerTipoDocEspecifico = ntnTipoDocumento.DNI Then
                        ' DNI front: chosen when EsCaraDniPorOcr accepts the text, when there are
                        ' at most seven lines (GetUpperBound 6 means indexes 0 to 6), or when the
                        ' caller forced DNI. The Or operator evaluates every operand, so
                        ' EsCaraDniPorOcr runs even when another test already holds.
                        ODatosEsp = New ClassDNIObtenerDatos(ResDocIdentidad)

                        Resultado = ODatosEsp.ObtenerDatosDniA(arrOCRCaraA)

                        ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.DNI
                        ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.DNICaraA
                    Else
                        ' Everything else on this face is parsed as an old NIE front; True is
                        ' passed to ObtenerDatos_NIEA here as in ObtenerNiePlastificado_CaraA.
                        oExtranjeros = New Class_NIEObtenerDatos(ResDocIdentidad)
                        Resultado = oExtranjeros.ObtenerDatos_NIEA(arrOCRCaraA, True)
                        ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.NIEAntiguo
                        ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.NIEAntiguoCaraA

                    End If
                End If
            End If

            oGdPictureImaging.ReleaseGdPictureImage(lID)


            ' Face B is read only for a positive image ID; it runs the same classification, but
            ' its face type goes into TipoDeDocumentoReverso and its result replaces face A's
            ' Resultado.
            If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then
                Dim iLID2 As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                    Resultado.Codigo = EResultado.ErrorImagen
                    Resultado.Texto = "Error al convertir la cara B del documento. Error de memoria"
                Else

                    ' Face B always gets contrast 10 and heights 18 to 45, whatever the
                    ' single-face setting, and has no short-text retry.
                    oGdPictureImaging.SetContrast(iLID2, 10)
                    oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)
                    ' Text and lines are cleared before the read so nothing from face A can reach
                    ' face B's classification.
                    strOCRResulCaraA = ""
                    ReDim arrOCRCaraA(0)
                    Resultado = OCRDoc(iLID2, strOCRResulCaraA, 2, 18, 45, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
                    ' Unlike face A, the IDESP marker is removed from the text before splitting.
                    arrOCRCaraA = strOCRResulCaraA.Replace("IDESP", "").Split(vbCrLf)

                    arrOCRCaraA = LimpiarArrayOCR(arrOCRCaraA)

                    'Tanto el dni francés como el DNI español tiene el numero de soporte en la caraB y estos datos no los leeemos

                    If EsCaraBPorTenerICAO(strOCRResulCaraA) Then
                        ' This back test differs from face A's: old NIE is chosen when the text is
                        ' not DNI-like and ResDocIdentidad already holds a document type other
                        ' than Nada, or when NIEAntiguo was forced.
                        If (EsCaraDniPorOcr(strOCRResulCaraA) = False And ResDocIdentidad.TipoDeDocumento <> ntnTipoDocumento.Nada) OrElse
                           glObtenerTipoDocEspecifico = ntnTipoDocumento.NIEAntiguo Then
                            ' Reuses face A's NIE parser when one exists, so both faces feed one
                            ' object.
                            If IsNothing(oExtranjeros) Then oExtranjeros = New Class_NIEObtenerDatos(ResDocIdentidad)
                            Resultado = oExtranjeros.ObtenerDatos_NIEB(arrOCRCaraA)
                            ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.NIEAntiguo
                            ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.NIEAntiguoCaraB
                        Else
                            Try
                                If (arrOCRCaraA(0).IndexOf("QQ") >= 0 OrElse arrOCRCaraA(0).IndexOf("EE") >= 0) OrElse
                                    Not EsCadenaSoloLetras(arrOCRCaraA(0).Substring(0, 1)) OrElse
                                    Not EsCadenaSoloLetras(arrOCRCaraA(1).Substring(0, 1)) OrElse
                                    Not EsCadenaSoloLetras(arrOCRCaraA(2).Substring(0, 2)) Then

                                    strOCRResulCaraA = ""
                                    Resultado = OCRDoc(iLID2, strOCRResulCaraA, 2, 27, 34, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
                                    Dim arrOCRCaraA2() As String = strOCRResulCaraA.Replace("IDESP", "").Split(vbCrLf)
                                    arrOCRCaraA2 = LimpiarArrayOCR(arrOCRCaraA2)

                                    arrOCRCaraA = LimpiarArrayOCRColumnaTituloDobleOCRDniB(arrOCRCaraA, arrOCRCaraA2)
                                    arrOCRCaraA = LimpiarArrayOCRColumnaTituloDniB(arrOCRCaraA)
                                End If
                            Catch ex As Exception
                            End Try

                            ' Reuses face A's DNI parser when one exists.
                            If IsNothing(ODatosEsp) Then ODatosEsp = New ClassDNIObtenerDatos(ResDocIdentidad)

                            Resultado = ODatosEsp.ObtenerDatosDniB(arrOCRCaraA)

                            ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.DNI
                            ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.DNICaraB
                        End If
                    ElseIf EsCaraDniPorOcr(strOCRResulCaraA) Or arrOCRCaraA.GetUpperBound(0) <= 6 Or
                           glObtenerTipoDocEspecifico = ntnTipoDocumento.DNI Then

                        ' Reuses face A's DNI parser when one exists; a face B that looks like a
                        ' front is typed DNICaraA in TipoDeDocumentoReverso.
                        If IsNothing(ODatosEsp) Then ODatosEsp = New ClassDNIObtenerDatos(ResDocIdentidad)
                        Resultado = ODatosEsp.ObtenerDatosDniA(arrOCRCaraA)
                        ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.DNI
                        ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.DNICaraA
                    Else
                        If IsNothing(oExtranjeros) Then oExtranjeros = New Class_NIEObtenerDatos(ResDocIdentidad)
                        Resultado = oExtranjeros.ObtenerDatos_NIEA(arrOCRCaraA, True)
                        ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.NIEAntiguo
                        ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.NIEAntiguoCaraA
                    End If
                End If

                oGdPictureImaging.ReleaseGdPictureImage(iLID2)

            End If

        Catch ex As Exception
            ' An exception outside the inner Try blocks ends the reading with EResultado.General
            ' and the exception message.
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        oGdPictureImaging.ReleaseGdPictureImage(lID)
        Return Resultado
    End Function

    ''' <summary>
    '''     GetPermisoResidencia
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenerPermisoResidencia(ByRef ResDocIdentidad As ntnDocumentoIdentidad,
                                             ImageIDCaraA As Integer,
                                             Optional ImageIDCaraB As Integer = 0) As Resultado
        ' Reads a Spanish residence permit. When face A is already typed as a back (plain or IR),
        ' it is read whole and parsed as an ICAO back; otherwise OCRDoc_PermisioResidencia reads
        ' the front zone by zone. Face B follows, and a face that proves to be the other side gets
        ' its type swapped with GetCaraContrariaMismoDoc.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Dim StROCRLecturaCaraA As String = ""
        Dim arrOCRCaraA() As String

        ' Set only when face A, typed as a back, shows ICAO lines; it then skips the front-zone
        ' reading below. It is also passed ByRef to OCRDoc_PermisioResidencia, which sets it from
        ' its own ICAO test.
        Dim bEsPasaporteICAO As Boolean = False
        ' Created by whichever branch first parses a face and reused for face B.
        Dim opResObtDatos As Class_PResidenciaObtenerDatos = Nothing ' Inicializamos la clase de obtención de datos

        Try

            ' Deskews ImagenCaraA in place before any clone is taken, so every clone made below
            ' starts from the deskewed pixels.
            oGdPictureImaging.AutoDeskew(ImagenCaraA)

            If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.PermisoResidenciaCaraB OrElse
               ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.PermisoResidenciaIRCaraB Then

                Dim lID As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                    Resultado.Codigo = EResultado.ErrorImagen
                    Return Resultado
                End If
                ' Clears an earlier region of interest so the whole face is read.
                oGdPictureImaging.ResetROI()
                oGdPictureImaging.FxStretchContrast(lID)
                oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)

                StROCRLecturaCaraA = ""
                ReDim arrOCRCaraA(0)

                StROCRLecturaCaraA = ""
                ' Whole face with character heights 18 to 34.
                Resultado = OCRDoc(lID, StROCRLecturaCaraA, 2, 18, 34, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
                ' The clone is released as soon as its text is read; the lines alone are parsed
                ' afterwards.
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                arrOCRCaraA = StROCRLecturaCaraA.Split(vbCrLf)
                arrOCRCaraA = LimpiarArrayOCR(arrOCRCaraA)
                If Not IsNothing(arrOCRCaraA) Then
                    ' ICAO lines confirm the back. In single-face mode, a face typed as a back
                    ' without ICAO lines returns ImagenVolteada at once so the caller can rotate
                    ' it; in two-face mode it falls through to the front reading below.
                    If EsCaraBPorTenerICAO(StROCRLecturaCaraA) Then

                        bEsPasaporteICAO = True
                        opResObtDatos = New Class_PResidenciaObtenerDatos(ResDocIdentidad)
                        Resultado = opResObtDatos.ObtenerDatos_PResidenciaB(arrOCRCaraA)

                        ' Si no se ha obtenido el lugar de nacimiento se intenta nuevamente
                        If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) Then

                            ' If the birthplace is still empty after parsing, a second read covers
                            ' only a strip along the top of a fresh clone.
                            lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                            If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                                Resultado.Codigo = EResultado.ErrorImagen
                                Return Resultado
                            End If

                            oGdPictureImaging.ResetROI()
                            ' Seteo de variable con parametros del mazimo aproximado a la información del dni
                            Dim t As Integer = 0
                            Dim l As Integer = 0
                            Dim w As Integer = 0
                            Dim h As Integer = 0

                            t = 5
                            ' Strip for a 1000 x 700 image: top 5, height Int(700/7)=100, left
                            ' Int(1000/4)=250, width 1000-250-5=745, which leaves out the left
                            ' quarter and a 5-pixel right margin.
                            h = Int(oGdPictureImaging.GetHeight(lID) / 7)
                            l = Int(oGdPictureImaging.GetWidth(lID) / 4)

                            w = oGdPictureImaging.GetWidth(lID) - l - 5

                            'Pintamos la imagen en Blanco y Negro y luego contraste para poder verla mejor.
                            oGdPictureImaging.FxStretchContrast(lID)
                            ' Stretch contrast, then a strong contrast of 125, then binarisation,
                            ' in that order, for this strip only.
                            oGdPictureImaging.SetContrast(lID, 125)
                            oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)


                            'Obtenemos el datos de la imagen por OCR
                            oGdPictureImaging.SetROI(l, t, w, h)

                            StROCRLecturaCaraA = ""
                            ReDim arrOCRCaraA(0)

                            StROCRLecturaCaraA = ""
                            Resultado = OCRDoc(lID, StROCRLecturaCaraA, 2, 18, 34, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)

                            ' The region of interest is cleared before the clone is released so
                            ' the next read starts unrestricted.
                            oGdPictureImaging.ResetROI()
                            oGdPictureImaging.ReleaseGdPictureImage(lID)

                            arrOCRCaraA = StROCRLecturaCaraA.Split(vbCrLf)
                            arrOCRCaraA = LimpiarArrayOCR(arrOCRCaraA)

                            ' Only date and place of birth are taken from the strip, and Resultado
                            ' reflects this last parse rather than the back parse above.
                            Resultado = opResObtDatos.ObtenerFechaLugarNacimiento(arrOCRCaraA)
                        End If

                    ElseIf ProcesarUnaSolaCara Then

                        Resultado.Codigo = EResultado.ImagenVolteada
                        Return Resultado

                    End If
                End If
            End If


            ' Front path, also reached when a face typed as a back showed no ICAO lines in
            ' two-face mode; the IR flag comes from the front type already stored in
            ' TipoDeDocumentoAnverso.
            If Not bEsPasaporteICAO Then
                If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.PermisoResidenciaIRCaraA Then
                    Resultado = OCRDoc_PermisioResidencia(ImageIDCaraA, StROCRLecturaCaraA, True, bEsPasaporteICAO, 2, 18, 34, cteCaracteresOCR)
                Else
                    Resultado = OCRDoc_PermisioResidencia(ImageIDCaraA, StROCRLecturaCaraA, False, bEsPasaporteICAO, 2, 18, 34, cteCaracteresOCR)
                End If

                oGdPictureImaging.ResetROI()
                arrOCRCaraA = StROCRLecturaCaraA.Replace("IXESP", "").Split(vbCrLf)
                arrOCRCaraA = StROCRLecturaCaraA.Split(vbCrLf)
                arrOCRCaraA = LimpiarArrayOCR(arrOCRCaraA)
                If Not IsNothing(arrOCRCaraA) Then
                    ' OCRDoc_PermisioResidencia returns a whole-image ICAO read when the front was
                    ' actually a back; the face type is then swapped to the other side of the same
                    ' document and CarasAlternadas is set so later steps know the faces came in
                    ' reverse order.
                    If EsCaraBPorTenerICAO(StROCRLecturaCaraA) Then
                        opResObtDatos = New Class_PResidenciaObtenerDatos(ResDocIdentidad)
                        Resultado = opResObtDatos.ObtenerDatos_PResidenciaB(arrOCRCaraA)
                        ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.PermisoResidencia
                        ResDocIdentidad.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoAnverso)
                        ResDocIdentidad.CarasAlternadas = True
                    Else
                        opResObtDatos = New Class_PResidenciaObtenerDatos(ResDocIdentidad)
                        Resultado = opResObtDatos.ObtenerDatos_PResidenciaA(arrOCRCaraA)
                        ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.PermisoResidencia
                    End If
                End If
            End If


            ' Face B mirrors face A: ImagenCaraB is deskewed in place, the whole face is read with
            ' stretch contrast, and ICAO lines lead to the back parser with the same birthplace
            ' strip retry.
            If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then
                oGdPictureImaging.AutoDeskew(ImagenCaraB)

                Dim iLID2 As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                    Resultado.Codigo = EResultado.ErrorImagen
                    Return Resultado

                End If
                oGdPictureImaging.ResetROI()
                oGdPictureImaging.FxStretchContrast(iLID2)
                oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)

                StROCRLecturaCaraA = ""
                ReDim arrOCRCaraA(0)
                StROCRLecturaCaraA = ""
                Resultado = OCRDoc(iLID2, StROCRLecturaCaraA, 2, 18, 34, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)

                oGdPictureImaging.ReleaseGdPictureImage(iLID2)
                arrOCRCaraA = StROCRLecturaCaraA.Split(vbCrLf)
                arrOCRCaraA = LimpiarArrayOCR(arrOCRCaraA)
                If Not IsNothing(arrOCRCaraA) Then
                    If EsCaraBPorTenerICAO(StROCRLecturaCaraA) Then

                        ' Uses the parser built while reading face A.
                        Resultado = opResObtDatos.ObtenerDatos_PResidenciaB(arrOCRCaraA)
                        ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.PermisoResidencia
                        ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.PermisoResidenciaCaraB
                        ' Si no se ha obtenido el lugar de nacimiento se intenta nuevamente
                        If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) Then

                            ' Fresh clone of face B for the birthplace strip, with the same
                            ' geometry and contrast steps as face A.
                            iLID2 = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                            If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                                Resultado.Codigo = EResultado.ErrorImagen
                                Return Resultado

                            End If

                            oGdPictureImaging.ResetROI()
                            ' Seteo de variable con parametros del mazimo aproximado a la información del dni
                            Dim t As Integer = 0
                            Dim l As Integer = 0
                            Dim w As Integer = 0
                            Dim h As Integer = 0

                            t = 5
                            h = Int(oGdPictureImaging.GetHeight(iLID2) / 7)
                            l = Int(oGdPictureImaging.GetWidth(iLID2) / 4)

                            w = oGdPictureImaging.GetWidth(iLID2) - l - 5

                            'Pintamos la imagen en Blanco y Negro y luego contraste para poder verla mejor.
                            oGdPictureImaging.FxStretchContrast(iLID2)
                            oGdPictureImaging.SetContrast(iLID2, 125)
                            oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)


                            'Obtenemos el datos de la imagen por OCR
                            oGdPictureImaging.SetROI(l, t, w, h)

                            StROCRLecturaCaraA = ""
                            ReDim arrOCRCaraA(0)

                            StROCRLecturaCaraA = ""
                            Resultado = OCRDoc(iLID2, StROCRLecturaCaraA, 2, 18, 34, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)

                            oGdPictureImaging.ResetROI()
                            oGdPictureImaging.ReleaseGdPictureImage(iLID2)

                            arrOCRCaraA = StROCRLecturaCaraA.Split(vbCrLf)
                            arrOCRCaraA = LimpiarArrayOCR(arrOCRCaraA)

                            If Not IsNothing(arrOCRCaraA) Then Resultado = opResObtDatos.ObtenerFechaLugarNacimiento(arrOCRCaraA)

                        End If

                    Else
                        ' Without ICAO lines face B is parsed as a front, and its
                        ' TipoDeDocumentoReverso is swapped to the opposite side of the same
                        ' document.
                        Resultado = opResObtDatos.ObtenerDatos_PResidenciaA(arrOCRCaraA)
                        ResDocIdentidad.TipoDeDocumentoReverso = GetCaraContrariaMismoDoc(ResDocIdentidad.TipoDeDocumentoReverso)
                    End If
                End If
            End If
            'Terminado la obtención de los datos

        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        Return Resultado
    End Function
    ''' <summary>
    '''     OCRDOC
    ''' </summary>
    ''' <param name="pIDImagen"></param>
    ''' <param name="strOcrresult"></param>
    ''' <param name="intNivelReconocimiento"></param>
    ''' <param name="intMinAltoChar"></param>
    ''' <param name="intMaxAltoChar"></param>
    ''' <param name="strCaracteresleer"></param>
    ''' <param name="ocrContexto"></param>
    ''' <returns></returns>
    Public Function OCRDoc(pIDImagen As Integer, ByRef strOcrresult As String,
                           Optional intNivelReconocimiento As Integer = 2, Optional intMinAltoChar As Integer = 0,
                           Optional intMaxAltoChar As Integer = 0, Optional strCaracteresleer As String = "",
                           Optional ocrContexto As OCRContext = OCRContext.OCRContextGlobalImage,
                           Optional intMinAnchoChar As Integer = 0) As Resultado
        ' Performs one OCR pass on pIDImagen within whatever region of interest the caller left on
        ' the shared imaging object; the caller also does all preprocessing. The text is returned
        ' through strOcrresult and the status through Resultado.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Try

            ' Reinit before every pass so height and width limits from a previous call never carry
            ' over; a limit argument of zero or less leaves the engine's reinitialised setting.
            oGdPictureImaging.OCRTesseractReinit()
            oGdPictureImaging.OCRTesseractSetPassCount(intNivelReconocimiento)
            ' The context is passed through; every call in this module passes
            ' OCRContextGlobalImage.
            oGdPictureImaging.OCRTesseractSetOCRContext(ocrContexto)

            If intMinAltoChar > 0 Then
                oGdPictureImaging.OCRTesseractSetMinCharHeight(intMinAltoChar)
            End If
            If intMaxAltoChar > 0 Then
                oGdPictureImaging.OCRTesseractSetMaxCharHeight(intMaxAltoChar)
            End If
            If intMinAnchoChar > 0 Then
                oGdPictureImaging.OCRTesseractSetMinCharWidth(intMinAnchoChar)
            End If

            ' The dictionary is always spa, loaded from RutaMotorOCRspa; strCaracteresleer is the
            ' whitelist, usually one of the constants above.
            strOcrresult = oGdPictureImaging.OCRTesseractDoOCR(pIDImagen, "spa", RutaMotorOCRspa, strCaracteresleer)

            ' Status 801 is reported as a missing dictionary folder, 802 as an unhandled engine
            ' exception; both clear the engine and return ErrorOCR. Any other status, including an
            ' empty text, returns Correcto.
            If oGdPictureImaging.GetStat = 801 Then
                Resultado.Codigo = EResultado.ErrorOCR
                Resultado.Texto = "No se ha encontrado la carpeta de los diccionarios de OCR = " & RutaMotorOCRspa
                oGdPictureImaging.OCRTesseractClear()
                Return Resultado
            ElseIf oGdPictureImaging.GetStat = 802 Then
                Resultado.Codigo = EResultado.ErrorOCR
                Resultado.Texto = "Excepcion no controloda del Motor OCR"

                oGdPictureImaging.OCRTesseractClear()
                Return Resultado
            End If
            ' Releases the engine after a normal pass; an exception goes straight to the Catch and
            ' skips this call.
            oGdPictureImaging.OCRTesseractClear()
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        Return Resultado
    End Function
    ''' <summary>
    '''     OCRDOCPermisoResidencia
    ''' </summary>
    ''' <param name="ImageIdColor"></param>
    ''' <param name="strOcrresult"></param>
    ''' <param name="EsTipo_IR"></param>
    ''' <param name="intNivelReconocimiento"></param>
    ''' <param name="intMinAltoChar"></param>
    ''' <param name="intMaxAltoChar"></param>
    ''' <param name="strCaracteresleer"></param>
    ''' <returns></returns>
    Public Function OCRDoc_PermisioResidencia(ImageIdColor As Integer, ByRef strOcrresult As String,
                                              ByVal EsTipo_IR As Boolean, ByRef EsCaraBICAO As Boolean,
                                              Optional intNivelReconocimiento As Integer = 2,
                                              Optional intMinAltoChar As Integer = 0, Optional intMaxAltoChar As Integer = 0,
                                              Optional strCaracteresleer As String = "") As Resultado
        ' Reads the front of a residence permit zone by zone and builds one string: the main
        ' block, then the locality and province lines, then FECHAEXPEDICION=..., then NIF=....
        ' Callers split the text on line breaks and parse the lines. If the main block shows ICAO
        ' lines, the whole image is read instead and EsCaraBICAO is set.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        ' strRes_DNI is scratch space for both the place and the issue-date reads, and strRes_NIF
        ' holds the number read.
        Dim strRes_DNI As String = "", strRes_NIF As String = ""
        ' bIntentarNif is a general retry flag reused by the place, date and number sections, not
        ' only by the NIF.
        Dim bIntentarNif As Boolean = False
        Dim strTextoAuxiliarOCR As String = ""
        ' These starting values are replaced by the geometry computed from the image size before
        ' any SetROI.
        Dim iTop As Integer = 85
        Dim iLeft As Integer = 305

        Dim iWidth As Integer = 460
        Dim iHeigth As Integer = 335

        Dim lID As Integer

        Try

            lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIdColor)

            If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                Resultado.Codigo = EResultado.ErrorImagen
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                Return Resultado
            End If

            '' parametros generar para cara IR es diferente a la TI
            If EsTipo_IR Then
                ' IR geometry for a 1000 x 700 image: top Int(700/6)-12=116-12=104, height
                ' Int(700-208-12)=480, left Int(1000/3.4)=294, width
                ' 1000-Int(1.5*294)=1000-441=559; contrast 10 follows.
                iTop = Int(oGdPictureImaging.GetHeight(lID) / 6) - 12
                iHeigth = Int(oGdPictureImaging.GetHeight(lID) - Int(iTop * 2) - 12)

                iLeft = Int(oGdPictureImaging.GetWidth(lID) / 3.4)
                iWidth = oGdPictureImaging.GetWidth(lID) - Int(1.5 * iLeft)

                oGdPictureImaging.SetROI(iLeft, iTop, iWidth, iHeigth)
                oGdPictureImaging.SetContrast(lID, 10)
            Else
                ' Other permits for 1000 x 700: top 116-10=106, height
                ' Int(700/2)+Int(106/2)=350+53=403, left Int(1000/4)=250, width
                ' 1000-Int(1.8*250)=550; contrast 90 follows.
                iTop = Int(oGdPictureImaging.GetHeight(lID) / 6) - 10
                iHeigth = Int(oGdPictureImaging.GetHeight(lID) / 2) + Int(iTop / 2)

                iLeft = Int(oGdPictureImaging.GetWidth(lID) / 4)
                iWidth = oGdPictureImaging.GetWidth(lID) - Int(1.8 * iLeft)

                oGdPictureImaging.SetROI(iLeft, iTop, iWidth, iHeigth)
                oGdPictureImaging.SetContrast(lID, 90)
            End If


            ' Binarisation comes after the contrast change, so the threshold works on the adjusted
            ' image.
            oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)

            oGdPictureImaging.OCRTesseractReinit()
            oGdPictureImaging.OCRTesseractSetPassCount(intNivelReconocimiento)
            oGdPictureImaging.OCRTesseractSetOCRContext(OCRContext.OCRContextGlobalImage)

            ' Unlike OCRDoc, missing limits are not left open: they default to 18 and 34 pixels.
            If intMinAltoChar > 0 Then
                oGdPictureImaging.OCRTesseractSetMinCharHeight(intMinAltoChar)
            Else
                oGdPictureImaging.OCRTesseractSetMinCharHeight(18)
            End If
            If intMaxAltoChar > 0 Then
                oGdPictureImaging.OCRTesseractSetMaxCharHeight(intMaxAltoChar)
            Else
                oGdPictureImaging.OCRTesseractSetMaxCharHeight(34)
            End If

            strOcrresult = oGdPictureImaging.OCRTesseractDoOCR(lID, "spa", RutaMotorOCRspa, strCaracteresleer)

            If oGdPictureImaging.GetStat = 801 Then
                Resultado.Codigo = EResultado.ErrorOCR
                Resultado.Texto = "No se ha encontrado la carpeta de los diccionarios de OCR = " & RutaMotorOCRspa
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                oGdPictureImaging.OCRTesseractClear()
                Return Resultado
            ElseIf oGdPictureImaging.GetStat = 802 Then
                Resultado.Codigo = EResultado.ErrorOCR
                Resultado.Texto = "Excepcion no controloda del Motor OCR"
                oGdPictureImaging.OCRTesseractClear()
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                Return Resultado
            End If

            ' An empty main read ends with ErrorOCR, and none of the zone reads below are
            ' attempted.
            If String.IsNullOrEmpty(strOcrresult) Then
                Resultado.Codigo = EResultado.ErrorOCR
                Resultado.Texto = "No se ha podido leer el documento por OCR"
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                oGdPictureImaging.OCRTesseractClear()
                Return Resultado
            End If
            '' la foto es una cara B ICAO

            EsCaraBICAO = False
            ' ICAO text means a back: the region of interest is dropped and the already binarised
            ' clone is read whole, replacing the zone text, while the place, date and number zones
            ' are skipped.
            If EsCaraBPorTenerICAO(strOcrresult) Then
                EsCaraBICAO = True
                oGdPictureImaging.ResetROI()
                strOcrresult = oGdPictureImaging.OCRTesseractDoOCR(lID, "spa", RutaMotorOCRspa, strCaracteresleer)

            Else
                Dim iLIDColorOrig As Integer = 0
                Dim arrcarasA() As String
                arrcarasA = strOcrresult.Split(vbCrLf)
                arrcarasA = LimpiarArrayOCR(arrcarasA)

                '' se obtiene provincia en base al NIE y la tj IR 
                If arrcarasA.Length > 1 Then
                    ' The last two lines should be locality and province in letters only; if
                    ' either contains anything else, or the last has three characters or fewer, a
                    ' lower zone is read with an upper-case-only whitelist. When the lines pass,
                    ' or there is only one line, the placeholders localidad and provincia are
                    ' appended instead.
                    If Not EsCadenaSoloLetras(arrcarasA(arrcarasA.GetUpperBound(0))) OrElse
                       Not EsCadenaSoloLetras(arrcarasA(arrcarasA.GetUpperBound(0) - 1)) OrElse
                       arrcarasA(arrcarasA.GetUpperBound(0)).Length <= 3 Then

                        ' A fresh clone is needed because the first was binarised with the
                        ' contrast chosen for the main zone.
                        oGdPictureImaging.ReleaseGdPictureImage(lID)
                        lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIdColor)
                        oGdPictureImaging.ResetROI()


                        If EsTipo_IR Then
                            ' IR place zone for 1000 x 700: top Int(700/1.5)=466, left 294, width
                            ' 559, height Int((700-466)/2)=117.
                            iTop = Int(oGdPictureImaging.GetHeight(lID) / 1.5)
                            iLeft = Int(oGdPictureImaging.GetWidth(lID) / 3.4)
                            iWidth = oGdPictureImaging.GetWidth(lID) - Int(1.5 * iLeft)
                            iHeigth = Int(oGdPictureImaging.GetHeight(lID) - iTop)
                            iHeigth = Int(iHeigth / 2)
                        Else
                            ' Other permits for 1000 x 700: top Int(700/2.2)=318, left
                            ' 2*Int(1000/5)=400, width 400, height Int(318/1.5)=212.
                            iTop = Int(oGdPictureImaging.GetHeight(lID) / 2.2)
                            iLeft = Int(oGdPictureImaging.GetWidth(lID) / 5)
                            iLeft = 2 * iLeft
                            iWidth = iLeft
                            iHeigth = Int(iTop / 1.5)
                        End If

                        oGdPictureImaging.SetROI(iLeft, iTop, iWidth, iHeigth)
                        bIntentarNif = False
                        If EsTipo_IR Then
                            ' Only the IR card gets extra contrast before binarising this zone.
                            oGdPictureImaging.SetContrast(lID, 90)
                        End If
                        oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)

                        ' Letters only, so digits cannot enter the place lines; the text is
                        ' trimmed before splitting.
                        strRes_DNI = oGdPictureImaging.OCRTesseractDoOCR(lID, "spa", RutaMotorOCRspa, "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ").Trim

                        bIntentarNif = False

                        If Not String.IsNullOrWhiteSpace(strRes_DNI) Then

                            arrcarasA = Nothing
                            arrcarasA = strRes_DNI.Split(vbCrLf)
                            ' This read is cleaned with LimpiarArrayOCR_eDniB, while the
                            ' contrast-70 retry below uses LimpiarArrayOCR.
                            arrcarasA = LimpiarArrayOCR_eDniB(arrcarasA)

                            'El apellido por defecto es muy generico y devolvia que era un numero de dni
                            If arrcarasA.Length > 1 AndAlso
                               arrcarasA(arrcarasA.GetUpperBound(0) - 1).Length > 3 AndAlso
                               arrcarasA(arrcarasA.GetUpperBound(0) - 1).Length > 3 Then

                                ' The last two cleaned lines are appended as locality and
                                ' province.
                                strOcrresult &= vbCrLf & arrcarasA(arrcarasA.GetUpperBound(0) - 1).Trim
                                strOcrresult &= vbCrLf & arrcarasA(arrcarasA.GetUpperBound(0)).Trim

                            Else
                                bIntentarNif = True
                            End If
                        Else
                            bIntentarNif = True
                        End If

                        ' Second try on a fresh clone of the colour image with contrast 70; this
                        ' clone is released right after its read.
                        If bIntentarNif Then

                            oGdPictureImaging.ResetROI()
                            iLIDColorOrig = oGdPictureImaging.CreateClonedGdPictureImage(ImageIdColor)
                            oGdPictureImaging.SetROI(iLeft, iTop, iWidth, iHeigth)
                            oGdPictureImaging.SetContrast(iLIDColorOrig, 70)

                            oGdPictureImaging.FxBlackNWhite(iLIDColorOrig, BitonalReduction.BitonalReductionFine)
                            strRes_DNI = oGdPictureImaging.OCRTesseractDoOCR(iLIDColorOrig, "spa", RutaMotorOCRspa, "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ").Trim
                            oGdPictureImaging.ReleaseGdPictureImage(iLIDColorOrig)

                            If Not String.IsNullOrWhiteSpace(strRes_DNI) Then

                                arrcarasA = Nothing
                                arrcarasA = strRes_DNI.Split(vbCrLf)
                                arrcarasA = LimpiarArrayOCR(arrcarasA)

                                ' With a single line only that line is appended, so the place
                                ' block may then have one line instead of two.
                                If arrcarasA.Length > 1 Then
                                    strOcrresult &= vbCrLf & arrcarasA(arrcarasA.GetUpperBound(0) - 1).Trim
                                    strOcrresult &= vbCrLf & arrcarasA(arrcarasA.GetUpperBound(0)).Trim
                                Else
                                    strOcrresult &= vbCrLf & arrcarasA(arrcarasA.GetUpperBound(0)).Trim
                                End If
                            Else
                                ' Both place reads came back empty, so the placeholders are
                                ' appended.
                                strOcrresult &= vbCrLf & "localidad"
                                strOcrresult &= vbCrLf & "provincia"
                            End If
                        End If
                    Else
                        strOcrresult &= vbCrLf & "localidad"
                        strOcrresult &= vbCrLf & "provincia"
                    End If
                Else
                    strOcrresult &= vbCrLf & "localidad"
                    strOcrresult &= vbCrLf & "provincia"
                End If

                '' se obtinene fechaexped
                oGdPictureImaging.ResetROI()
                ' Issue-date zone for 1000 x 700: top Int(700/4)=175, iwidcalc Int(1000/5)=200,
                ' left 4*200-Int(200/4)=750, width 1000-750-10=240, height Int(175/1.5)=116, a
                ' strip near the right edge.
                iTop = Int(oGdPictureImaging.GetHeight(lID) / 4)
                Dim iwidcalc As Double = Int(oGdPictureImaging.GetWidth(lID) / 5)
                iLeft = (4 * iwidcalc) - (Int(iwidcalc / 4))
                iWidth = oGdPictureImaging.GetWidth(lID) - iLeft - 10
                iHeigth = Int(iTop / 1.5)
                oGdPictureImaging.SetROI(iLeft, iTop, iWidth, iHeigth)
                ' Contrast 80 and binarisation are applied to the clone already processed for the
                ' place zone, so their effects build up on the same pixels.
                oGdPictureImaging.SetContrast(lID, 80)
                oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
                bIntentarNif = False

                ' Only digits and '-' are allowed for the date.
                strRes_DNI = oGdPictureImaging.OCRTesseractDoOCR(lID, "spa", RutaMotorOCRspa, "0123456789-").Trim
                ' Needs more than five characters; spaces are removed and only the last six kept,
                ' so '1 2 0 3 2 0 2 4' becomes '12032024' and then '032024'. The value is appended
                ' only if the result of DarFormatoFeccha passes IsDate.
                If Not String.IsNullOrWhiteSpace(strRes_DNI) AndAlso strRes_DNI.Length > 5 Then
                    strRes_DNI = strRes_DNI.Replace(" ", "")

                    If strRes_DNI.Length > 6 Then
                        strRes_DNI = Right(strRes_DNI, 6)
                    End If

                    strRes_DNI = DarFormatoFeccha(strRes_DNI, False)

                    If IsDate(strRes_DNI) Then
                        strOcrresult &= vbCrLf & "FECHAEXPEDICION=" & strRes_DNI
                    Else
                        bIntentarNif = True
                    End If
                Else
                    bIntentarNif = True
                End If

                oGdPictureImaging.ResetROI()
                If bIntentarNif Then


                    oGdPictureImaging.ResetROI()
                    oGdPictureImaging.SetROI(iLeft, iTop, iWidth, iHeigth)

                    ' Dilating the bitonal clone thickens the strokes before the same zone is read
                    ' again.
                    oGdPictureImaging.FxBitonalDilate4(lID)

                    strRes_DNI = oGdPictureImaging.OCRTesseractDoOCR(lID, "spa", RutaMotorOCRspa, "0123456789-").Trim

                    ' Here any read longer than three characters is appended without a date check.
                    ' If the text without spaces is longer than six, the first space- or
                    ' line-separated piece longer than four characters is kept, so '120324 7'
                    ' gives '120324'; a single unbroken piece is cut to its first six characters.
                    If Not String.IsNullOrWhiteSpace(strRes_DNI) AndAlso strRes_DNI.Length > 3 Then
                        strTextoAuxiliarOCR = strRes_DNI.Replace(" ", "")

                        If strTextoAuxiliarOCR.Length > 6 Then


                            Dim arrFecha() As String

                            arrFecha = strRes_DNI.Split(" ")
                            If arrFecha.Length = 1 Then
                                arrFecha = strRes_DNI.Split(vbCrLf)
                                If arrFecha.Length = 1 Then
                                    strRes_DNI = Left(strRes_DNI, 6)
                                Else
                                    For intfy = 0 To arrFecha.GetUpperBound(0)
                                        If arrFecha(intfy).Length > 4 Then
                                            strRes_DNI = arrFecha(intfy)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Else
                                For intfy = 0 To arrFecha.GetUpperBound(0)
                                    If arrFecha(intfy).Length > 4 Then
                                        strRes_DNI = arrFecha(intfy)
                                        Exit For
                                    End If
                                Next
                            End If
                        Else
                            strRes_DNI = strTextoAuxiliarOCR
                        End If

                        strOcrresult &= vbCrLf & "FECHAEXPEDICION=" & strRes_DNI


                    Else
                        ' Last resort on a fresh deskewed colour clone with no contrast change;
                        ' when even this read fails, an empty FECHAEXPEDICION= is appended, so
                        ' every non-ICAO result carries the key.
                        oGdPictureImaging.ResetROI()
                        iLIDColorOrig = oGdPictureImaging.CreateClonedGdPictureImage(ImageIdColor)
                        oGdPictureImaging.SetROI(iLeft, iTop, iWidth, iHeigth)

                        oGdPictureImaging.AutoDeskew(iLIDColorOrig)
                        oGdPictureImaging.FxBlackNWhite(iLIDColorOrig, BitonalReduction.BitonalReductionFine)
                        bIntentarNif = False

                        strRes_DNI = oGdPictureImaging.OCRTesseractDoOCR(iLIDColorOrig, "spa", RutaMotorOCRspa,
                                                                         "0123456789-").Trim

                        If Not String.IsNullOrWhiteSpace(strRes_DNI) AndAlso strRes_DNI.Length > 3 Then

                            strOcrresult &= vbCrLf & "FECHAEXPEDICION=" & strRes_DNI

                        Else

                            strOcrresult &= vbCrLf & "FECHAEXPEDICION="
                        End If
                        oGdPictureImaging.ReleaseGdPictureImage(iLIDColorOrig)

                    End If
                End If

                '' se obtine nif
                oGdPictureImaging.ResetROI()

                ' NIF zone. IR for 1000 x 700: top 466 and height 117, then top 466+117-5=578 and
                ' height Int(117/1.5)=78, left and width 294. Other permits: iT2=Int(700/3)=233,
                ' top 466, height 116, left 200+Int(200/3)=266, width 266+Int(200/4)=316.
                Dim iT2 As Integer = Int(oGdPictureImaging.GetHeight(lID) / 3)

                If EsTipo_IR Then
                    iTop = Int(oGdPictureImaging.GetHeight(lID) / 1.5)
                    iLeft = Int(oGdPictureImaging.GetWidth(lID) / 3.4)
                    iWidth = iLeft
                    iHeigth = Int(oGdPictureImaging.GetHeight(lID) - iTop)
                    iHeigth = Int(iHeigth / 2)
                    iTop = iTop + iHeigth - 5
                    iHeigth = Int(iHeigth / 1.5)
                Else
                    iTop = 2 * iT2
                    iHeigth = Int(iT2 / 2)
                    iwidcalc = Int(oGdPictureImaging.GetWidth(lID) / 5)
                    iLeft = iwidcalc + (Int(iwidcalc / 3))
                    iWidth = iLeft + Int(iwidcalc / 4)
                End If

                oGdPictureImaging.SetROI(iLeft, iTop, iWidth, iHeigth)

                ' Binarises again the clone already used for the date reads.
                oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
                bIntentarNif = False
                ' The whitelist holds digits, '-' and upper-case consonants only.
                strRes_NIF = oGdPictureImaging.OCRTesseractDoOCR(lID, "spa", RutaMotorOCRspa, "BCDFGHJKLMNPQRSTVWXYZ0123456789-").Trim

                ' Needs more than seven characters; spaces are removed, the text is cut to nine,
                ' and it is accepted only if exactly nine characters pass ComprobarNumDoc as an
                ' NIE.
                If Not String.IsNullOrWhiteSpace(strRes_NIF) AndAlso strRes_NIF.Length > 7 Then

                    strRes_NIF = strRes_NIF.Replace(" ", "")
                    If strRes_NIF.Length > 9 Then
                        strRes_NIF = Left(strRes_NIF, 9)
                    End If
                    If strRes_NIF.Length = 9 AndAlso ComprobarNumDoc(TipoDNIEnum.NIE, strRes_NIF, "") Then
                        strOcrresult &= vbCrLf & "NIF=" & strRes_NIF
                    Else
                        bIntentarNif = True
                    End If
                Else
                    bIntentarNif = True
                End If

                If bIntentarNif Then

                    ' The retry raises contrast on the same processed clone and reads the same
                    ' zone with the same checks.
                    oGdPictureImaging.SetContrast(lID, 70)
                    bIntentarNif = False

                    strRes_NIF = oGdPictureImaging.OCRTesseractDoOCR(lID, "spa", RutaMotorOCRspa, "BCDFGHJKLMNPQRSTVWXYZ0123456789-").Trim

                    If Not String.IsNullOrWhiteSpace(strRes_NIF) AndAlso strRes_NIF.Length > 7 Then
                        strRes_NIF = strRes_NIF.Replace(" ", "")
                        If strRes_NIF.Length > 9 Then
                            strRes_NIF = Left(strRes_NIF, 9)
                        End If
                        If strRes_NIF.Length = 9 AndAlso ComprobarNumDoc(TipoDNIEnum.NIE, strRes_NIF, "") Then
                            strOcrresult &= vbCrLf & "NIF=" & strRes_NIF
                        Else
                            bIntentarNif = True
                        End If
                    Else
                        bIntentarNif = True
                    End If
                End If

                ' The processed clone is released here; the final try reads the caller's colour
                ' image directly, using the same region of interest.
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                If bIntentarNif Then
                    oGdPictureImaging.ResetROI()
                    oGdPictureImaging.SetROI(iLeft, iTop, iWidth, iHeigth)

                    Dim strRes_NIFColor As String = oGdPictureImaging.OCRTesseractDoOCR(ImageIdColor, "spa", RutaMotorOCRspa, "0123456789-BCDFGHJKLMNPQRSTVWXYZ").Trim

                    If Not String.IsNullOrWhiteSpace(strRes_NIFColor) AndAlso strRes_NIFColor.Length > 7 Then
                        ' Line breaks are stripped as well, so a number split over two lines can
                        ' still reach nine characters.
                        strRes_NIFColor = strRes_NIFColor.Replace(" ", "").Replace(vbCr, "").Replace(vbLf, "")
                        If strRes_NIFColor.Length > 9 Then
                            strRes_NIFColor = Left(strRes_NIFColor, 9)
                        End If
                        If strRes_NIFColor.Length = 9 AndAlso ComprobarNumDoc(TipoDNIEnum.NIE, strRes_NIFColor, "") Then
                            strOcrresult &= vbCrLf & "NIF=" & strRes_NIFColor
                        Else
                            ' When every try fails, the last binarised read is appended unchecked,
                            ' possibly empty, so each non-ICAO result ends with a NIF= line.
                            strOcrresult &= vbCrLf & "NIF=" & strRes_NIF
                        End If
                    Else
                        strOcrresult &= vbCrLf & "NIF=" & strRes_NIF
                    End If
                End If

            End If ''' fin de revisar si la cara b tiene icao

        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        ' The final release and engine clear run on every path that reaches here, including after
        ' an exception.
        oGdPictureImaging.ReleaseGdPictureImage(lID)
        oGdPictureImaging.OCRTesseractClear()
        Return Resultado
    End Function
    ''' <summary>
    '''     GetPasaporteEspanol
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenerPasaporte(ByRef ResDocIdentidad As ntnDocumentoIdentidad,
                                     ImageIDCaraA As Integer,
                                     Optional ImageIDCaraB As Integer = 0,
                                     Optional NoVoltear As Boolean = False,
                                     Optional NumeroPasadas As Integer = 1) As Resultado
        ' Reads a passport's MRZ from face A in up to five increasingly aggressive OCR attempts.
        ' Each attempt after the first runs only when a broad test on the parsed fields fails: a
        ' missing number, name or country, dates that IsDate rejects, or junk such as ')',
        ' 'SSSSS', 'FFFF' or 'IVI'. Every new read is reparsed in full by
        ' ObtenerDatos_PasaporteCompleto.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Dim orOCRPaso1 As String = ""
        Dim arrOCRPaso1() As String
        Dim oPasaporte As Class_PasaportesObtenerDatos
        ' OCRDoc_PasaporteEspanol fills this with the MRZ rectangle (Mzr_left, Mzr_top, Mzr_width,
        ' Mzr_height), and every later attempt reuses it as its region of interest.
        Dim oZonasMzr As New Class_Pasaportes_DetectarZonaMZR
        ' Set when the country code read as D<<, 0<< or 010 and the 1-bit conversion path was
        ' taken; the fourth attempt then converts at threshold 25 instead of 40.
        Dim Damos_OCRColor As Boolean = False

        Try

            ' The parser holds ResDocIdentidad from the start, so every attempt writes into the
            ' same record and each field test reads whatever the latest parse left there.
            oPasaporte = New Class_PasaportesObtenerDatos(ResDocIdentidad)

            Resultado = OCRDoc_PasaporteEspanol(ImageIDCaraA, orOCRPaso1, oZonasMzr, NoVoltear, NumeroPasadas)

            ' A flipped page is returned at once, before any parsing, so the caller can rotate it.
            If Resultado.Codigo = EResultado.ImagenVolteada Then Return Resultado

            arrOCRPaso1 = orOCRPaso1.Split(vbCrLf)
            arrOCRPaso1 = LimpiarArrayOCR(arrOCRPaso1)
            ' A read of one line or fewer cannot hold an MRZ and is reported as ErrorProcesar.
            If Resultado.Codigo <> EResultado.Correcto OrElse IsNothing(arrOCRPaso1) OrElse arrOCRPaso1.Length <= 1 Then
                Resultado.Codigo = EResultado.ErrorProcesar
            Else

                Resultado = oPasaporte.ObtenerDatos_PasaporteCompleto(arrOCRPaso1)
            End If

            'SI NO ENCONTRAMOS las letras principales MRZ tratamos de mejorar la deteccion
            If Resultado.Codigo <> EResultado.Correcto OrElse
               ((String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) Or
                 String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB)) AndAlso arrOCRPaso1.Length >= 7) OrElse
               (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) AndAlso
                (String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisOCRB) OrElse
                 Not EsCadenaSoloLetras(ResDocIdentidad.CodigoPaisOCRB) OrElse
                 (Not IsDate(ResDocIdentidad.FechaCaducidadOCRB) AndAlso
                  Not IsDate(ResDocIdentidad.FechaNacimientoOCRB)))) OrElse
               (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) OrElse
                (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroOCRB) AndAlso arrOCRPaso1.Length >= 5) OrElse
                (Not IsDate(ResDocIdentidad.FechaCaducidadOCRB) AndAlso Not IsDate(ResDocIdentidad.FechaNacimientoOCRB)) OrElse
                (Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroOCRB) AndAlso
                 (ResDocIdentidad.NombreApellidoPrimeroOCRB.Contains(")") OrElse
                  ResDocIdentidad.NombrePropioCaraOCRB.Contains("SSSSS") OrElse
                  ResDocIdentidad.NombrePropioCaraOCRB.Contains("FFFF"))) OrElse
                (ResDocIdentidad.CodigoPaisOCRB <> "ESP" AndAlso
                 (arrOCRPaso1(arrOCRPaso1.GetUpperBound(0)).Contains("IVI") OrElse
                  (arrOCRPaso1(arrOCRPaso1.GetUpperBound(0)).Contains("/") AndAlso
                   (Not IsDate(ResDocIdentidad.FechaCaducidadOCRB) OrElse
                    Not IsDate(ResDocIdentidad.FechaNacimientoOCRB))))) OrElse
                (Not String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisOCRB) AndAlso
                 Not EsCadenaSoloLetras(ResDocIdentidad.CodigoPaisOCRB) AndAlso
                 ResDocIdentidad.CodigoPaisOCRB <> "D<<" AndAlso
                 ResDocIdentidad.CodigoPaisOCRB <> "0<<")) Then
                ' Second attempt, entered when the first parse failed or any field test above
                ' holds; the code is reset to Correcto before the new read.
                Resultado.Codigo = EResultado.Correcto
                Dim lID As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                Try
                    ' A failed clone is recorded in Resultado but the attempt goes on; an
                    ' exception inside this block is swallowed, and the previous text and lines
                    ' are kept.
                    If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                        Resultado.Codigo = EResultado.ErrorImagen
                    End If

                    oGdPictureImaging.SetROI(oZonasMzr.Mzr_left, oZonasMzr.Mzr_top, oZonasMzr.Mzr_width,
                                             oZonasMzr.Mzr_height)
                    ' Country codes D<<, 0<< and 010 get a plain 1-bit conversion at threshold 40
                    ' and a read with no height limits; other codes are binarised and read with a
                    ' minimum height of 20.
                    If Not String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisOCRB) AndAlso
                       (ResDocIdentidad.CodigoPaisOCRB = "D<<" OrElse ResDocIdentidad.CodigoPaisOCRB = "0<<" OrElse
                        ResDocIdentidad.CodigoPaisOCRB = "010") Then
                        oGdPictureImaging.ConvertTo1Bpp(lID, 40)
                        oGdPictureImaging.AutoDeskew(lID)
                        Resultado = OCRDoc(lID, orOCRPaso1, 2, 0, 0, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
                        Damos_OCRColor = True
                    Else
                        ' On the second pass the MRZ region is dropped and contrast 80 is applied,
                        ' so the read covers the whole page.
                        If NumeroPasadas = 2 Then
                            oGdPictureImaging.ResetROI()
                            oGdPictureImaging.SetContrast(lID, 80)
                        End If

                        oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
                        oGdPictureImaging.AutoDeskew(lID)
                        Resultado = OCRDoc(lID, orOCRPaso1, 2, 20, 0, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
                    End If

                    oGdPictureImaging.ResetROI()
                    arrOCRPaso1 = orOCRPaso1.Split(vbCrLf)
                    arrOCRPaso1 = LimpiarArrayOCR(arrOCRPaso1)
                    ' If this read collapses to a single line, the same clone is binarised again
                    ' within the MRZ zone and read with minimum height 18.
                    If Resultado.Codigo = EResultado.Correcto AndAlso Not IsNothing(arrOCRPaso1) AndAlso
                       arrOCRPaso1.Length = 1 Then

                        oGdPictureImaging.SetROI(oZonasMzr.Mzr_left, oZonasMzr.Mzr_top, oZonasMzr.Mzr_width,
                                             oZonasMzr.Mzr_height)

                        oGdPictureImaging.AutoDeskew(lID)
                        oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)

                        Resultado = OCRDoc(lID, orOCRPaso1, 2, 18, 0, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)

                        oGdPictureImaging.ResetROI()
                        arrOCRPaso1 = orOCRPaso1.Split(vbCrLf)
                        arrOCRPaso1 = LimpiarArrayOCR(arrOCRPaso1)
                    End If
                Catch ex As Exception

                End Try

                ' Released after the Try, so the clone is freed even when an exception was
                ' swallowed.
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                If Resultado.Codigo <> EResultado.Correcto OrElse IsNothing(arrOCRPaso1) OrElse arrOCRPaso1.Length <= 1 Then
                    Resultado.Codigo = EResultado.ErrorProcesar
                Else
                    Resultado = oPasaporte.ObtenerDatos_PasaporteCompleto(arrOCRPaso1)
                End If
            End If

            'SI NO ENCONTRAMOS las letras principales MRZ tratamos de mejorar la deteccion porrque probablemente los lio con el fondo
            If Resultado.Codigo <> EResultado.Correcto OrElse (String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) AndAlso arrOCRPaso1.Length >= 10) OrElse
                (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) AndAlso
                (String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisOCRB) OrElse
                Not EsCadenaSoloLetras(ResDocIdentidad.CodigoPaisOCRB))) OrElse
                (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) OrElse
                 String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroOCRB) OrElse
                 (ResDocIdentidad.CodigoPaisOCRB <> "ESP" AndAlso
                  (arrOCRPaso1(arrOCRPaso1.GetUpperBound(0)).Contains("IVI") OrElse
                   (arrOCRPaso1(arrOCRPaso1.GetUpperBound(0)).Contains("/") AndAlso Not IsDate(ResDocIdentidad.FechaCaducidadOCRB)))) OrElse
                 (Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroOCRB) AndAlso
                      (ResDocIdentidad.NombreApellidoPrimeroOCRB.Contains("IVI") OrElse
                       ResDocIdentidad.NombreApellidoPrimeroOCRB.Contains("IVI") OrElse
                       ResDocIdentidad.NombreApellidoPrimeroOCRB.Contains(")") OrElse
                       ResDocIdentidad.NombreApellidoPrimeroOCRB.Contains("SSSSS") OrElse
                       ResDocIdentidad.NombreApellidoPrimeroOCRB.Contains("FFFF"))) OrElse
                 (Not String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisOCRB) AndAlso
                  Not EsCadenaSoloLetras(ResDocIdentidad.CodigoPaisOCRB) AndAlso
                  ResDocIdentidad.CodigoPaisOCRB <> "D<<")) Then
                ' Third attempt. Its test is stricter on names, since an empty surname alone now
                ' triggers it. The MRZ zone is darkened with brightness -30 and contrast 160,
                ' binarised, and read with a whitelist that adds '(' and ')'.
                Resultado.Codigo = EResultado.Correcto
                oGdPictureImaging.ResetROI()
                Dim lID As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                Try
                    If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                        Resultado.Codigo = EResultado.ErrorImagen
                    End If

                    oGdPictureImaging.SetROI(oZonasMzr.Mzr_left, oZonasMzr.Mzr_top, oZonasMzr.Mzr_width,
                                             oZonasMzr.Mzr_height)
                    oGdPictureImaging.AutoDeskew(lID)

                    'Pintamos la imagen en Blanco y Negro y luego contraste para poder verla mejor
                    oGdPictureImaging.SetBrightness(lID, -30)
                    oGdPictureImaging.SetContrast(lID, 160)
                    oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)

                    Resultado = OCRDoc(lID, orOCRPaso1, 2, 20, 0, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿()", OCRContext.OCRContextGlobalImage)

                    oGdPictureImaging.ResetROI()
                    arrOCRPaso1 = orOCRPaso1.Split(vbCrLf)
                    arrOCRPaso1 = LimpiarArrayOCR(arrOCRPaso1)
                    If Not IsNothing(arrOCRPaso1) Then
                        Resultado = oPasaporte.ObtenerDatos_PasaporteCompleto(arrOCRPaso1)
                    Else
                        Resultado.Codigo = EResultado.ErrorProcesar
                    End If
                Catch ex As Exception
                End Try

                oGdPictureImaging.ReleaseGdPictureImage(lID)
                If Resultado.Codigo <> EResultado.Correcto OrElse (String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) AndAlso arrOCRPaso1.Length >= 10) OrElse
                   (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) AndAlso
                    (String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisOCRB) Or
                    Not EsCadenaSoloLetras(ResDocIdentidad.CodigoPaisOCRB))) OrElse
                   (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) OrElse
                    String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroOCRB) OrElse
                    (ResDocIdentidad.CodigoPaisOCRB <> "ESP" AndAlso
                     (arrOCRPaso1(arrOCRPaso1.GetUpperBound(0)).Contains("IVI") OrElse
                     ((arrOCRPaso1(arrOCRPaso1.GetUpperBound(0)).Contains("/") OrElse
                     arrOCRPaso1(arrOCRPaso1.GetUpperBound(0)).Contains("Ú")) AndAlso Not IsDate(ResDocIdentidad.FechaCaducidadOCRB)))) OrElse
                     (Not String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisOCRB) AndAlso
                      Not EsCadenaSoloLetras(ResDocIdentidad.CodigoPaisOCRB) AndAlso
                      ResDocIdentidad.CodigoPaisOCRB <> "D<<")) Then
                    ' Fourth attempt: a 1-bit conversion of the MRZ zone at threshold 25 after the
                    ' D<< path, else 40, then deskew and a read with no height limits. The test
                    ' before it also treats 'Ú' in the last line together with an invalid expiry
                    ' date as junk.
                    Resultado.Codigo = EResultado.Correcto
                    oGdPictureImaging.ResetROI()
                    lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                    Try
                        If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                            Resultado.Codigo = EResultado.ErrorImagen
                        End If

                        oGdPictureImaging.SetROI(oZonasMzr.Mzr_left, oZonasMzr.Mzr_top, oZonasMzr.Mzr_width,
                                                 oZonasMzr.Mzr_height)
                        If Damos_OCRColor Then
                            oGdPictureImaging.ConvertTo1Bpp(lID, 25)
                        Else
                            oGdPictureImaging.ConvertTo1Bpp(lID, 40)
                        End If
                        oGdPictureImaging.AutoDeskew(lID)

                        Resultado = OCRDoc(lID, orOCRPaso1, 2, 0, 0, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
                        oGdPictureImaging.ResetROI()
                        arrOCRPaso1 = orOCRPaso1.Split(vbCrLf)
                        arrOCRPaso1 = LimpiarArrayOCR(arrOCRPaso1)
                        If Not IsNothing(arrOCRPaso1) Then
                            Resultado = oPasaporte.ObtenerDatos_PasaporteCompleto(arrOCRPaso1)
                        Else
                            Resultado.Codigo = EResultado.ErrorProcesar
                        End If
                    Catch ex As Exception
                    End Try

                    oGdPictureImaging.ReleaseGdPictureImage(lID)

                    If Resultado.Codigo <> EResultado.Correcto OrElse (String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) AndAlso arrOCRPaso1.Length >= 10) OrElse (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) AndAlso
                    (String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisOCRB) Or
                    Not EsCadenaSoloLetras(ResDocIdentidad.CodigoPaisOCRB))) OrElse
                       (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) OrElse
                        String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroOCRB) OrElse
                        (ResDocIdentidad.CodigoPaisOCRB <> "ESP" AndAlso
                         (arrOCRPaso1(arrOCRPaso1.GetUpperBound(0)).Contains("IVI") OrElse
                          ((arrOCRPaso1(arrOCRPaso1.GetUpperBound(0)).Contains("/") OrElse
                          arrOCRPaso1(arrOCRPaso1.GetUpperBound(0)).Contains("Ú")) AndAlso Not IsDate(ResDocIdentidad.FechaCaducidadOCRB)))) OrElse
                         (Not String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisOCRB) AndAlso
                          Not EsCadenaSoloLetras(ResDocIdentidad.CodigoPaisOCRB) AndAlso
                          ResDocIdentidad.CodigoPaisOCRB <> "D<<")) Then
                        Resultado.Codigo = EResultado.Correcto
                        ' Fifth step: unless NoVoltear is set, one more read uses contrast 210 and
                        ' minimum height 20. Either way, the page is declared ImagenVolteada when
                        ' the parse failed, or when the given name is missing or the text has no
                        ' '<' and the country code is empty or non-letter other than D<<. AndAlso
                        ' binds tighter than OrElse, so a failed parse is enough on its own.
                        If Not NoVoltear Then

                            lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                            Try
                                If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                                    Resultado.Codigo = EResultado.ErrorImagen
                                End If
                                oGdPictureImaging.SetROI(oZonasMzr.Mzr_left, oZonasMzr.Mzr_top, oZonasMzr.Mzr_width, oZonasMzr.Mzr_height)
                                oGdPictureImaging.AutoDeskew(lID)

                                'Pintamos la imagen en Blanco y Negro y luego contraste para poder verla mejor.
                                oGdPictureImaging.SetContrast(lID, 210)
                                oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)


                                Resultado = OCRDoc(lID, orOCRPaso1, 2, 20, 0, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
                                oGdPictureImaging.ResetROI()
                                arrOCRPaso1 = orOCRPaso1.Split(vbCrLf)
                                arrOCRPaso1 = LimpiarArrayOCR(arrOCRPaso1)

                            Catch ex As Exception

                            End Try
                            oGdPictureImaging.ReleaseGdPictureImage(lID)
                            If Resultado.Codigo <> EResultado.Correcto OrElse IsNothing(arrOCRPaso1) OrElse
                               arrOCRPaso1.Length <= 1 Then
                                Resultado.Codigo = EResultado.ErrorProcesar
                            Else
                                Resultado = oPasaporte.ObtenerDatos_PasaporteCompleto(arrOCRPaso1)
                            End If

                            If Resultado.Codigo <> EResultado.Correcto OrElse
                               (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) OrElse
                                Not orOCRPaso1.Contains("<")) AndAlso
                               (String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisOCRB) Or
                                (Not EsCadenaSoloLetras(ResDocIdentidad.CodigoPaisOCRB) AndAlso
                                 ResDocIdentidad.CodigoPaisOCRB <> "D<<")) Then
                                Resultado.Codigo = EResultado.ImagenVolteada
                            End If

                        Else
                            If Resultado.Codigo <> EResultado.Correcto OrElse
                               (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) OrElse
                                Not orOCRPaso1.Contains("<")) AndAlso
                               (String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisOCRB) Or
                                (Not EsCadenaSoloLetras(ResDocIdentidad.CodigoPaisOCRB) AndAlso
                                 ResDocIdentidad.CodigoPaisOCRB <> "D<<")) Then
                                Resultado.Codigo = EResultado.ImagenVolteada
                            End If
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try


        Return Resultado
    End Function
    ''' <summary>
    '''     OCRDocPasaporteEspanol(
    ''' </summary>
    ''' <param name="ImageIdColor"></param>
    ''' <param name="strOcrresult"></param>
    ''' <param name="ZonasMZR">Ejecta las zionas de la MRz como resultado de las coordinadas</param>
    ''' <returns></returns>
    Public Function OCRDoc_PasaporteEspanol(ImageIdColor As Integer, ByRef strOcrresult As String,
                                            ByRef ZonasMZR As Class_Pasaportes_DetectarZonaMZR, NoVoltear As Boolean, Optional NumeroPasada As Integer = 1) _
        As Resultado
        ' First passport read. It locates the MRZ and recognises it, returning the raw text and,
        ' through ZonasMZR, the rectangle used. NumeroPasada selects the preprocessing: passes
        ' below 3 search for the MRZ, pass 3 reads the whole page.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        ' The clone is taken before the Try, so the release after the Try always has an ID to
        ' free.
        Dim lID As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIdColor)


        Try

            If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                Resultado.Codigo = EResultado.ErrorImagen
                Return Resultado
            End If
            oGdPictureImaging.ResetROI()
            oGdPictureImaging.AutoDeskew(lID)
            ' Pass 1 and any unknown value use stretch contrast, pass 2 contrast 120, pass 3
            ' contrast 40; binarisation follows in every case.
            Select Case NumeroPasada
                Case 1
                    oGdPictureImaging.FxStretchContrast(lID)

                Case 2
                    oGdPictureImaging.SetContrast(lID, 120)
                Case 3
                    oGdPictureImaging.SetContrast(lID, 40)
                Case Else
                    oGdPictureImaging.FxStretchContrast(lID)

            End Select


            oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)

            'No Obtenemos cordenadas  es para rehacer el proceso
            If NumeroPasada < 3 Then
                ' When the MRZ is found but its anchor accuracy is below 83 and flipping is
                ' allowed, EsPaspaorteRotado decides whether the page is upside down.
                Resultado = ZonasMZR.CalcularROI_MZRPasaporte(lID)
                If Resultado.Codigo = EResultado.Correcto AndAlso ZonasMZR.ZonaAnchor.accuracyZonaOMR < 83 AndAlso
               Not NoVoltear Then
                    If EsPaspaorteRotado(lID) Then

                        oGdPictureImaging.ReleaseGdPictureImage(lID)
                        Resultado.Codigo = EResultado.ImagenVolteada
                        Return Resultado
                    End If
                End If
                If Resultado.Codigo = EResultado.Correcto Then

                    oGdPictureImaging.SetROI(ZonasMZR.Mzr_left, ZonasMZR.Mzr_top, ZonasMZR.Mzr_width,
                                             ZonasMZR.Mzr_height)
                Else
                    ' Failing to find the MRZ is not an error. After the flip check, the zone
                    ' comes from fixed positions chosen by the page size in dAnchoCentimetros and
                    ' dAltoCentimetros: an uncut A5, a badly cut A5, or otherwise A6.
                    Resultado.Codigo = EResultado.Correcto

                    If Not NoVoltear Then
                        If EsPaspaorteRotado(lID) Then

                            oGdPictureImaging.ReleaseGdPictureImage(lID)
                            Resultado.Codigo = EResultado.ImagenVolteada
                            Return Resultado
                        End If
                    End If
                    If EsPasaporteVerticalSinRecortar(dAnchoCentimetros, dAltoCentimetros) Then
                        '4 y 5 caso especial
                        ZonasMZR.CalcularZonasPorPosicionA5()
                    ElseIf EsPasaporteVerticalA5MalRecortado(dAnchoCentimetros, dAltoCentimetros) Then
                        ZonasMZR.CalcularZonasPorPosicionA5MAlRecortados()
                    Else
                        ZonasMZR.CalcularZonasPorPosicionA6()
                    End If

                    oGdPictureImaging.SetROI(ZonasMZR.Mzr_left, ZonasMZR.Mzr_top, ZonasMZR.Mzr_width,
                                             ZonasMZR.Mzr_height)
                    oGdPictureImaging.AutoDeskew(lID)
                End If
            Else
                'El prcimer Ocr es para localizar la zon de la M<R
                oGdPictureImaging.ResetROI()
            End If

            ' Minimum height 18 with no maximum, using the whitelist that includes parentheses.
            Resultado = OCRDoc(lID, strOcrresult, 2, 18, 0, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿()", OCRContext.OCRContextGlobalImage)
            ' Empty text, four characters or fewer, Ñ together with both '?' and '¿', or '???'
            ' count as a failed read. A fresh clone of the colour image is then converted to 1 bit
            ' at threshold 25 and read in the same zone with no height limits.
            If strOcrresult = String.Empty OrElse strOcrresult.Length <= 4 OrElse
               (strOcrresult.Contains("Ñ") AndAlso strOcrresult.Contains("?") AndAlso strOcrresult.Contains("¿")) _
                OrElse strOcrresult.Contains("???") Then
                oGdPictureImaging.ResetROI()
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIdColor)
                oGdPictureImaging.ConvertTo1Bpp(lID, 25)
                oGdPictureImaging.SetROI(ZonasMZR.Mzr_left, ZonasMZR.Mzr_top, ZonasMZR.Mzr_width, ZonasMZR.Mzr_height)
                oGdPictureImaging.AutoDeskew(lID)
                Resultado = OCRDoc(lID, strOcrresult, 2, 0, 0, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
            End If

        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        ' Reset and release run after every path through the Try, including exceptions; the early
        ' returns above release the clone themselves.
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.ReleaseGdPictureImage(lID)
        Return Resultado
    End Function

    ''' <summary>
    '''     GetDniAntiguo
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenerDniAntiguo(ByRef ResDocIdentidad As ntnDocumentoIdentidad,
                                      ImageIDCaraA As Integer,
                                      Optional ImageIDCaraB As Integer = 0) As Resultado
        ' Reads an old DNI. Face A is read with lower-case letters allowed, and a SEX label in its
        ' text marks it as the back; that sets CarasAlternadas, so face B is then parsed as the
        ' front.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Dim strOCRResulCaraA As String = ""


        Try
            Dim arrOCRCaraA() As String


            Dim ODniA As ClassDniAntiguo_ObtenerDatos
            Dim lID As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

            If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                Resultado.Codigo = EResultado.ErrorImagen
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                Return Resultado
            End If

            oGdPictureImaging.ResetROI()
            oGdPictureImaging.FxStretchContrast(lID)
            oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)

            ' Heights 16 to 36 with the mixed-case whitelist.
            Resultado = OCRDoc(lID, strOCRResulCaraA, 2, 16, 36, cteCaracteresOCRMinusculas, OCRContext.OCRContextGlobalImage)

            oGdPictureImaging.ReleaseGdPictureImage(lID)

            arrOCRCaraA = strOCRResulCaraA.Split(vbCrLf)
            arrOCRCaraA = LimpiarArrayOCR(arrOCRCaraA)
            ' The parser is created once and used for both faces.
            ODniA = New ClassDniAntiguo_ObtenerDatos(ResDocIdentidad)
            If Not IsNothing(arrOCRCaraA) Then
                If EsCaraBPorSexo(strOCRResulCaraA) Then
                    ' A back found on face A goes through the LimpiarArrayOCR_eDniB cleaner as
                    ' well before parsing.
                    arrOCRCaraA = LimpiarArrayOCR_eDniB(arrOCRCaraA)
                    Resultado = ODniA.ObtenerDatos_DniAntiguoB(arrOCRCaraA)

                    ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.DNIAntiguo
                    ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.DNIAntiguoCaraB
                    ResDocIdentidad.CarasAlternadas = True
                Else
                    Resultado = ODniA.ObtenerDatos_DniAntiguoA(arrOCRCaraA)
                    ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.DNIAntiguo
                    ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.DNIAntiguoCaraA
                End If

            End If


            ' Face B gets binarisation only, with no contrast step, and heights 24 to 40 with the
            ' upper-case whitelist.
            If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then
                Dim iLID2 As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                    Resultado.Codigo = EResultado.ErrorImagen
                    Return Resultado
                End If

                oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)
                strOCRResulCaraA = ""
                ReDim arrOCRCaraA(0)
                strOCRResulCaraA = ""


                Resultado = OCRDoc(iLID2, strOCRResulCaraA, 2, 24, 40, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
                oGdPictureImaging.ReleaseGdPictureImage(iLID2)

                arrOCRCaraA = strOCRResulCaraA.Split(vbCrLf)
                arrOCRCaraA = LimpiarArrayOCR_eDniB(arrOCRCaraA)
                ' CarasAlternadas, set while reading face A, decides which parser face B uses.
                If ResDocIdentidad.CarasAlternadas Then
                    Resultado = ODniA.ObtenerDatos_DniAntiguoA(arrOCRCaraA)
                    ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.DNIAntiguo
                    ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.DNIAntiguoCaraA
                Else
                    Resultado = ODniA.ObtenerDatos_DniAntiguoB(arrOCRCaraA)
                    ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.DNIAntiguo
                    ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.DNIAntiguoCaraB
                End If
            End If
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        Return Resultado
    End Function
    ''' <summary>
    '''     Es Una Cara Nbdt Dni Per Comproparo si tiene la leta
    ''' </summary>
    ''' <param name="strCad"></param>
    ''' <returns></returns>
    Function EsCaraBPorSexo(ByVal strCad As String) As Boolean
        ' Case-sensitive search, so 'Sex' or 'sex' in the text does not count; a Nothing argument
        ' throws a NullReferenceException.
        If strCad.IndexOf("SEX") >= 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    '''     Obtenemos los datos de un exctranjero
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenereDIExtranjeros(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer,
                                          Optional ImageIDCaraB As Integer = 0) As Resultado
        ' Routes foreign identity cards to ObtenereDniExtranjerosCaraAB. It decides from the face
        ' types already stored in ResDocIdentidad whether each image is read as a front (True) or
        ' a back (False), and sets OcrB to MRZ when a document number was found.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        Try


            ' Known backs, single-face mode and the old German, French and Italian fronts are read
            ' with bEsCaraA False, which gives them the back-side retries and the back parser in
            ' the reader.
            If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.ExtranjeroB OrElse
               ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.PermisoResidenciaLituaniaCaraB OrElse
               ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.PermisoResidenciaItaliaCaraB OrElse
               ProcesarUnaSolaCara OrElse
               ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA OrElse
               ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDFranciaCaraA OrElse
               ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDItaliaCaraA Then

                Resultado = ObtenereDniExtranjerosCaraAB(ResDocIdentidad, False, ImageIDCaraA)
                ' Old German and French fronts are marked MRZ even when no number was read.
                If Not String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) OrElse
                   Not String.IsNullOrEmpty(ResDocIdentidad.NumeroDocumento) OrElse
                   ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA OrElse
                   ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDFranciaCaraA Then
                    ResDocIdentidad.OcrB = "MRZ"
                End If
            Else
                Resultado = ObtenereDniExtranjerosCaraAB(ResDocIdentidad, True, ImageIDCaraA)
                If Not String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) OrElse
                   Not String.IsNullOrEmpty(ResDocIdentidad.NumeroDocumento) OrElse
                   ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA Then
                    ResDocIdentidad.OcrB = "MRZ"
                End If
            End If

            If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then
                ' If face A was a back and face B is typed ExtranjeroA, face B is read as a front,
                ' and Exit Try skips the back reading below.
                If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.ExtranjeroB OrElse
                   ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.PermisoResidenciaLituaniaCaraB OrElse
                   ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.PermisoResidenciaItaliaCaraB Then
                    If ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.ExtranjeroA Then
                        Resultado = ObtenereDniExtranjerosCaraAB(ResDocIdentidad, True, ImageIDCaraB)
                        If Not String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) Then
                            ResDocIdentidad.OcrB = "MRZ"
                        End If
                        Exit Try
                    End If
                End If
                ' Otherwise face B is read as a back, unless it is an old German back whose number
                ' is already known.
                If ResDocIdentidad.TipoDeDocumentoReverso <> ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraB OrElse
                   String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) Then

                    Resultado = ObtenereDniExtranjerosCaraAB(ResDocIdentidad, False, ImageIDCaraB)
                    If Not String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) Then ResDocIdentidad.OcrB = "MRZ"
                End If

            End If
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try

        Return Resultado
    End Function
    ''' <summary>
    '''     obtenemos  los datos de un extranjero
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <param name="bEsCaraA"></param>
    ''' <returns></returns>
    Public Function ObtenereDniExtranjerosCaraAB(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal bEsCaraA As Boolean,
                                                 Optional ImageIDCaraB As Integer = 0) As Resultado


        ' Reads one face of a foreign card; ImageIDCaraB is the image to read, whichever face it
        ' is. It reads the lower band with type-specific preprocessing, then retries up to three
        ' times on the whole image while the ICAO line count or the parsed fields fail the checks.
        ' Class_ExtranjerosObtenerDatos parses, with _B for backs and _A for fronts.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Dim strOcrresultado As String = ""
        Dim arrOCRCaraA() As String
        Dim oExtranjero As Class_ExtranjerosObtenerDatos
        Dim iLIDColorOrig As Integer = 0

        Try

            ' With no positive image ID nothing is read and Correcto is returned.
            If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then
                Dim iT As Integer
                Dim XDerecha As Integer
                Dim iAncho As Integer
                Dim iH2 As Integer
                Dim iLID2 As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                    Resultado.Codigo = EResultado.ErrorImagen
                    Return Resultado
                End If

                oExtranjero = New Class_ExtranjerosObtenerDatos(ResDocIdentidad)

                oGdPictureImaging.ResetROI()


                ' Lower band for a 1000 x 700 image: top 700-Int(700/2.5)=420, height
                ' 700-420+30=310, left 5, width 1000-7=993.
                iT = oGdPictureImaging.GetHeight(iLID2)
                iT = iT - Int(iT / 2.5)
                iH2 = oGdPictureImaging.GetHeight(iLID2) - iT + 30
                XDerecha = 5

                iAncho = oGdPictureImaging.GetWidth(iLID2) - 7

                ' Swedish, Polish, Dutch, Luxembourg and German types each get their own
                ' brightness or contrast value before binarisation, matched against either face
                ' type.
                If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDSueciaCaraB OrElse
                   ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDSueciaCaraB Then
                    oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)
                ElseIf ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDPoloniaCaraB OrElse
                       ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDPoloniaCaraB Then
                    oGdPictureImaging.SetBrightness(iLID2, 90)
                    oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)
                ElseIf ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDPaisesBajosModelo011CaraB OrElse
                       ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDPaisesBajosModelo011CaraB Then
                    oGdPictureImaging.SetBrightness(iLID2, 75)
                    oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)
                ElseIf ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDPaisesBajos2001CaraB OrElse
                       ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDPaisesBajos2001CaraB Then
                    oGdPictureImaging.SetBrightness(iLID2, 50)
                    oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)
                ElseIf ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDLuxemburgo2014CaraB OrElse
                       ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDLuxemburgo2014CaraB Then
                    oGdPictureImaging.SetContrast(iLID2, 10)
                    oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)
                ElseIf ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA OrElse
                       ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA Then
                    oGdPictureImaging.SetBrightness(iLID2, 130)
                    oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)
                ElseIf ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDAlemaniaCaraB OrElse
                       ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDAlemaniaCaraB Then
                    oGdPictureImaging.SetContrast(iLID2, 20)
                    oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)
                Else
                    ' AndAlso binds tighter than OrElse, so this is bEsCaraA OrElse
                    ' ProcesarUnaSolaCara: fronts and single-face backs get stretch contrast,
                    ' two-face backs contrast 10.
                    If bEsCaraA OrElse Not bEsCaraA AndAlso ProcesarUnaSolaCara Then
                        oGdPictureImaging.FxStretchContrast(iLID2)
                    Else
                        oGdPictureImaging.SetContrast(iLID2, 10)
                    End If
                    oGdPictureImaging.FxBlackNWhite(iLID2, BitonalReduction.BitonalReductionFine)
                End If


                oGdPictureImaging.SetROI(XDerecha, iT, iAncho, iH2)

                ReDim arrOCRCaraA(0)
                strOcrresultado = ""

                ' The defaults of 18 and 48 are replaced by the sizes TamannosFuenteOCR returns
                ' for foreign documents with the True flag.
                Dim oTam As New TamannosFuenteOCR
                Dim minTam As Integer = 18
                Dim maxTam As Integer = 48
                oTam.ObtenerTamannoFuenteOCR(ntnTipoDocumento.Extranjero, True)
                minTam = oTam.intMinAnchoFuenteOCR
                maxTam = oTam.intMaxAltoFuenteOCR
                Resultado = OCRDoc(iLID2, strOcrresultado, 2, minTam, maxTam, cteCaracteresOCR,
                                   OCRContext.OCRContextGlobalImage)
                ' Trimming before the split drops leading and trailing blank lines.
                strOcrresultado = strOcrresultado.Trim
                arrOCRCaraA = strOcrresultado.Split(vbCrLf)

                arrOCRCaraA = LimpiarArrayOCR_eDniB(arrOCRCaraA)
                ' The region of interest is cleared here, so every retry below reads the whole
                ' image rather than the lower band.
                oGdPictureImaging.ResetROI()
                oGdPictureImaging.ReleaseGdPictureImage(iLID2)


                ' A back in ICAO-only mode with no document type yet and fewer than three ICAO
                ' lines is handed to the Spanish DNI back reader. Its number is then repaired in
                ' two parts: all but the last character through ArreglarPosibleNumero, the last
                ' through ArreglarPosibleLetras, so '12345678Z' is split into '12345678' and 'Z'.
                If Not bEsCaraA AndAlso Not arrOCRCaraA Is Nothing AndAlso ImageIDCaraB <> 0 AndAlso
                   glLeerSoloICAO AndAlso ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.Nada AndAlso
                   oExtranjero.NumeroLineasIcao(arrOCRCaraA) < 3 Then

                    Resultado = ObtenerDniPlastificado_CaraB(ResDocIdentidad, ImageIDCaraB)

                    ResDocIdentidad.NumerDocumentoOCRB =
                        ArreglarPosibleNumero(
                            ResDocIdentidad.NumerDocumentoOCRB.Substring(0, ResDocIdentidad.NumerDocumentoOCRB.Length - 1)) &
                        ArreglarPosibleLetras(
                            ResDocIdentidad.NumerDocumentoOCRB.Substring(ResDocIdentidad.NumerDocumentoOCRB.Length - 1, 1))
                    oGdPictureImaging.ResetROI()

                    Return Resultado
                End If

                ' Retry when the ICAO line count does not fit the face. For fronts: at most one
                ' ICAO line. For backs: too few lines, three ICAO lines among four or more, at
                ' most one ICAO line, or more than two on a French front. And binds tighter than
                ' OrElse in the first clause.
                If arrOCRCaraA Is Nothing And Not bEsCaraA OrElse
                   (arrOCRCaraA.Length <= 2 AndAlso Not bEsCaraA AndAlso ProcesarUnaSolaCara AndAlso
                    oExtranjero.NumeroLineasIcao(arrOCRCaraA) < 2) OrElse
                   (bEsCaraA AndAlso oExtranjero.NumeroLineasIcao(arrOCRCaraA) <= 1) OrElse
                   (Not bEsCaraA AndAlso arrOCRCaraA.Length >= 4 AndAlso
                    oExtranjero.NumeroLineasIcao(arrOCRCaraA) = 3) OrElse
                   (Not bEsCaraA AndAlso
                    oExtranjero.NumeroLineasIcao(arrOCRCaraA) < 2 AndAlso
                    arrOCRCaraA.Length <= 2) OrElse
                   (Not bEsCaraA AndAlso
                    oExtranjero.NumeroLineasIcao(arrOCRCaraA) <= 1 AndAlso
                    arrOCRCaraA.Length >= 2) OrElse
                   (Not bEsCaraA AndAlso
                    oExtranjero.NumeroLineasIcao(arrOCRCaraA) > 2 AndAlso
                    arrOCRCaraA.Length > 2 AndAlso ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDFranciaCaraA) Then

                    'Probamos de nuevo añadiendo brillo
                    iLIDColorOrig = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                    If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                        Resultado.Codigo = EResultado.ErrorImagen

                    End If


                    ' The first clone is released at once and a second one taken; only the second
                    ' is processed and read.
                    oGdPictureImaging.ReleaseGdPictureImage(iLIDColorOrig)
                    iLIDColorOrig = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                    If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                        Resultado.Codigo = EResultado.ErrorImagen
                    End If

                    ' Old German fronts get brightness 50. Otherwise the first pass's contrast
                    ' choice is swapped: contrast 10 where stretch was used before, stretch where
                    ' contrast 10 was used.
                    If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA OrElse
                       ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA Then
                        oGdPictureImaging.SetBrightness(iLIDColorOrig, 50)
                    Else
                        If bEsCaraA OrElse Not bEsCaraA AndAlso ProcesarUnaSolaCara Then
                            oGdPictureImaging.SetContrast(iLIDColorOrig, 10)
                        Else
                            oGdPictureImaging.FxStretchContrast(iLIDColorOrig)
                        End If
                    End If


                    oGdPictureImaging.FxBlackNWhite(iLIDColorOrig, BitonalReduction.BitonalReductionFine)
                    Resultado = OCRDoc(iLIDColorOrig, strOcrresultado, 2, minTam, maxTam, cteCaracteresOCR,
                                       OCRContext.OCRContextGlobalImage)
                    oGdPictureImaging.ReleaseGdPictureImage(iLIDColorOrig)
                    arrOCRCaraA = strOcrresultado.Split(vbCrLf)
                    arrOCRCaraA = LimpiarArrayOCR_eDniB(arrOCRCaraA)
                End If

                ' Parses only when lines exist, with bEsCaraA choosing the front or back parser.
                If Not arrOCRCaraA Is Nothing Then
                    If Not bEsCaraA Then
                        Resultado = oExtranjero.ObtenerDatos_Extrajeros_B(arrOCRCaraA)
                    Else
                        Resultado = oExtranjero.ObtenerDatos_Extrajeros_A(arrOCRCaraA)
                    End If

                End If
                'arreglando algunas mezclas de la zona Icao
                'Si los datos del nim de doc llega mal o no existe  queremos sacar los datos en modo color 


                If arrOCRCaraA Is Nothing OrElse String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) OrElse
                   ResDocIdentidad.NumerDocumentoOCRB.Contains("<") OrElse ResDocIdentidad.NumerDocumentoOCRB.Contains("/") OrElse
                   (String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidadOCRB) AndAlso
                    String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoOCRB)) OrElse
                   (Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidadOCRB) AndAlso
                    Not IsDate(DarFormatoFeccha(ResDocIdentidad.FechaCaducidadOCRB, True))) OrElse
                   (Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoOCRB) AndAlso
                    Not IsDate(DarFormatoFeccha(ResDocIdentidad.FechaNacimientoOCRB, True))) OrElse
                   (Not String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) AndAlso
                    (ResDocIdentidad.NumerDocumentoOCRB <>
                     QUITARCARACTERESNOVALIDOSNOMBREFILES(ResDocIdentidad.NumerDocumentoOCRB) OrElse
                     ResDocIdentidad.NumerDocumentoOCRB <> QuitarAcentosLeidosOCR(ResDocIdentidad.NumerDocumentoOCRB))) OrElse
                   (Not String.IsNullOrEmpty(ResDocIdentidad.DigitoControl1NumDocOCRB) AndAlso
                    IsNumeric(ResDocIdentidad.DigitoControl1NumDocOCRB) AndAlso
                    ResDocIdentidad.CodigoPais = "CHE" AndAlso
                    CalcularDigitoControlCampoOCRB(ResDocIdentidad.NumerDocumentoOCRB) <>
                    ResDocIdentidad.DigitoControl1NumDocOCRB) OrElse
                   (Not String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) AndAlso
                    ResDocIdentidad.NumerDocumentoOCRB.Length <> 12 AndAlso
                    ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDFranciaCaraA) OrElse
                   ResDocIdentidad.NumerDocumentoOCRB.Length < 6 OrElse
                   String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisEmisor) Then

                    ' Third try when the number is missing, has fewer than six characters, holds
                    ' '<' or '/', or would be changed by QUITARCARACTERESNOVALIDOSNOMBREFILES or
                    ' QuitarAcentosLeidosOCR. It also runs when a date is missing or unparsable, a
                    ' Swiss check digit fails, a French front's number is not twelve long, or the
                    ' issuing country is empty.
                    iLIDColorOrig = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                    If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                        Resultado.Codigo = EResultado.ErrorImagen

                    End If
                    ' Polish, Dutch and old German types get stretch contrast, every other type
                    ' except the new German back gets brightness 50, then the whole image is
                    ' binarised and deskewed.
                    If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDPoloniaCaraB OrElse
                       ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDPoloniaCaraB OrElse
                       ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDPaisesBajosModelo011CaraB OrElse
                       ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDPaisesBajosModelo011CaraB OrElse
                       ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDPaisesBajos2001CaraB OrElse
                       ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDPaisesBajos2001CaraB OrElse
                       ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA OrElse
                       ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA Then
                        oGdPictureImaging.FxStretchContrast(iLIDColorOrig)
                    Else
                        If ResDocIdentidad.TipoDeDocumentoAnverso <> ntnTipoCarasDocumento.IDAlemaniaCaraB AndAlso
                           ResDocIdentidad.TipoDeDocumentoReverso <> ntnTipoCarasDocumento.IDAlemaniaCaraB Then
                            oGdPictureImaging.SetBrightness(iLIDColorOrig, 50)

                        End If
                    End If
                    oGdPictureImaging.FxBlackNWhite(iLIDColorOrig, BitonalReduction.BitonalReductionFine)
                    oGdPictureImaging.AutoDeskew(iLIDColorOrig)

                    Resultado = OCRDoc(iLIDColorOrig, strOcrresultado, 2, minTam, maxTam, cteCaracteresOCR,
                                       OCRContext.OCRContextGlobalImage)
                    oGdPictureImaging.ReleaseGdPictureImage(iLIDColorOrig)
                    ' These lines are parsed with the back parser when there are at least two of
                    ' them.
                    arrOCRCaraA = strOcrresultado.Split(vbCrLf)
                    arrOCRCaraA = LimpiarArrayOCR_eDniB(arrOCRCaraA)
                    'arreglamo al sacar el no documento

                    If Not arrOCRCaraA Is Nothing AndAlso arrOCRCaraA.Length > 1 Then
                        Resultado = oExtranjero.ObtenerDatos_Extrajeros_B(arrOCRCaraA)
                        'FIN DEL PROCESO OCR
                    Else

                        ' With one line or none, a fourth read uses contrast 150 on a fresh clone.
                        iLIDColorOrig = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                        If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                            Resultado.Codigo = EResultado.ErrorImagen

                        End If
                        oGdPictureImaging.SetContrast(iLIDColorOrig, 150)
                        oGdPictureImaging.FxBlackNWhite(iLIDColorOrig, BitonalReduction.BitonalReductionFine)
                        oGdPictureImaging.AutoDeskew(iLIDColorOrig)

                        Resultado = OCRDoc(iLIDColorOrig, strOcrresultado, 2, minTam, maxTam, cteCaracteresOCR,
                                           OCRContext.OCRContextGlobalImage)
                        arrOCRCaraA = strOcrresultado.Split(vbCrLf)
                        arrOCRCaraA = LimpiarArrayOCR_eDniB(arrOCRCaraA)
                        oGdPictureImaging.ReleaseGdPictureImage(iLIDColorOrig)

                        If Not arrOCRCaraA Is Nothing Then

                            Resultado = oExtranjero.ObtenerDatos_Extrajeros_B(arrOCRCaraA)
                        End If
                    End If


                    If arrOCRCaraA Is Nothing OrElse String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoOCRB) OrElse
                       ResDocIdentidad.NumerDocumentoOCRB.Contains("<") OrElse
                       (String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidadOCRB) AndAlso
                        String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoOCRB)) OrElse
                       (Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidadOCRB) AndAlso
                        Not IsDate(DarFormatoFeccha(ResDocIdentidad.FechaCaducidadOCRB, True)) AndAlso
                        Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoOCRB) AndAlso
                        Not IsDate(DarFormatoFeccha(ResDocIdentidad.FechaNacimientoOCRB, True))) OrElse
                       (Not String.IsNullOrEmpty(ResDocIdentidad.DigitoControl1NumDocOCRB) AndAlso
                        IsNumeric(ResDocIdentidad.DigitoControl1NumDocOCRB) AndAlso
                        ResDocIdentidad.CodigoPais = "FRA" AndAlso
                        CalcularDigitoControlCampoOCRB(ResDocIdentidad.NumerDocumentoOCRB) <>
                        ResDocIdentidad.DigitoControl1NumDocOCRB) Then

                        ' Last try with brightness 25, run when the number is still missing or
                        ' holds '<', both dates are missing or both unparsable, or a French check
                        ' digit from CalcularDigitoControlCampoOCRB does not match.
                        iLIDColorOrig = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                        If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                            Resultado.Codigo = EResultado.ErrorImagen

                        End If

                        oGdPictureImaging.SetBrightness(iLIDColorOrig, 25)
                        oGdPictureImaging.FxBlackNWhite(iLIDColorOrig, BitonalReduction.BitonalReductionFine)
                        oGdPictureImaging.AutoDeskew(iLIDColorOrig)
                        Resultado = OCRDoc(iLIDColorOrig, strOcrresultado, 2, minTam, maxTam, cteCaracteresOCR,
                                           OCRContext.OCRContextGlobalImage)
                        arrOCRCaraA = strOcrresultado.Split(vbCrLf)
                        arrOCRCaraA = LimpiarArrayOCR_eDniB(arrOCRCaraA)
                        oGdPictureImaging.ReleaseGdPictureImage(iLIDColorOrig)
                        If Not arrOCRCaraA Is Nothing Then
                            Resultado = oExtranjero.ObtenerDatos_Extrajeros_B(arrOCRCaraA)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        ' Only the last retry clone can still be held in iLIDColorOrig here; earlier ones were
        ' released where they were read.
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.ReleaseGdPictureImage(iLIDColorOrig)
        Return Resultado
    End Function
    ''' <summary>
    '''     GetNieEspPlastificado
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <returns></returns>
    Public Function ObtenerNIE_CaraA(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer) As Resultado
        ' Reads an NIE front. A body zone is read first; if the document number then fails
        ' ComprobarNumDoc as an NIE, up to two reads of a bottom-left strip go through
        ' ObtenerDatos_NIEA_Numero.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Dim strOCRResultado As String = ""
        Dim arrOCRCaraA() As String
        Dim iTop As Integer = 0
        Dim iLeft As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeigth As Integer = 0
        Dim lID As Integer
        Dim arrOcr() As String
        Dim OExtranjero As Class_NIEObtenerDatos = Nothing

        Try
            lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
            If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                Resultado.Codigo = EResultado.ErrorImagen
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                Return Resultado
            End If

            oGdPictureImaging.ResetROI()

            ' Body zone for 1000 x 700: top Int(700/6)=116, height 700-116-25=559, left
            ' Int(1000/4)=250, width 750.
            iTop = Int(oGdPictureImaging.GetHeight(lID) / 6)
            iHeigth = oGdPictureImaging.GetHeight(lID) - iTop - 25

            iLeft = Int(oGdPictureImaging.GetWidth(lID) / 4)
            iWidth = oGdPictureImaging.GetWidth(lID) - iLeft

            oGdPictureImaging.FxStretchContrast(lID)
            oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
            oGdPictureImaging.SetROI(iLeft, iTop, iWidth, iHeigth)

            Resultado = OCRDoc(lID, strOCRResultado, 2, 20, 32, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)

            ' Under 20 characters, a fresh clone is read again with contrast 90 instead of stretch
            ' contrast.
            If String.IsNullOrEmpty(strOCRResultado) OrElse strOCRResultado.Length < 20 Then
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                oGdPictureImaging.ResetROI()
                lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                oGdPictureImaging.SetContrast(lID, 90)
                oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
                oGdPictureImaging.SetROI(iLeft, iTop, iWidth, iHeigth)

                Resultado = OCRDoc(lID, strOCRResultado, 2, 20, 32, cteCaracteresOCR,
                                   OCRContext.OCRContextGlobalImage)
            End If

            arrOCRCaraA = strOCRResultado.Split(vbCrLf)
            arrOCRCaraA = LimpiarArrayOCR(arrOCRCaraA)

            If Not String.IsNullOrEmpty(strOCRResultado) Then
                OExtranjero = New Class_NIEObtenerDatos(ResDocIdentidad)
                ' False is passed to ObtenerDatos_NIEA here, while the plastic NIE readers pass
                ' True.
                Resultado = OExtranjero.ObtenerDatos_NIEA(arrOCRCaraA, False)
                ' A valid NIE number ends the reading and the number strips below are skipped.
                If Not String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoCaraA) AndAlso
                   ComprobarNumDoc(TipoDNIEnum.NIE, ResDocIdentidad.NumerDocumentoCaraA, "") Then

                    'Si hemos pasado por aqui y se ha obtenido un dni valido ( no significa que sea el del titukar) Significa
                    ' que estamos continuando con el proceso por lo que damos como valido éste doc y dejmos fuera el obtener
                    'los demas datos
                    oGdPictureImaging.ReleaseGdPictureImage(lID)

                Else
                    ' Number strip for 1000 x 700: height Int(700/5)=140 placed at top 560, left
                    ' 5, width Int(250*1.5)=375, height 139, read with heights 16 to 55.
                    iHeigth = Int(oGdPictureImaging.GetHeight(lID) / 5)

                    oGdPictureImaging.SetROI(5, oGdPictureImaging.GetHeight(lID) - iHeigth, Int(iLeft * 1.5), iHeigth - 1)
                    Resultado = OCRDoc(lID, strOCRResultado, 2, 16, 55, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)

                    oGdPictureImaging.ResetROI()
                    arrOcr = strOCRResultado.Split(vbCrLf)
                    ' ObtenerDatos_NIEA_Numero receives the raw split lines without cleaning, and
                    ' its return value is not stored.
                    OExtranjero.ObtenerDatos_NIEA_Numero(arrOcr)
                    oGdPictureImaging.ReleaseGdPictureImage(lID)
                    'Creamos nueva imagen
                    If Not String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoCaraA) AndAlso
                       ComprobarNumDoc(TipoDNIEnum.NIE, ResDocIdentidad.NumerDocumentoCaraA, "") Then
                        ' A valid number leaves the Try with the result of the strip read; lID was
                        ' already released above.
                        Exit Try

                    Else


                        ' Fresh stretched clone and a wider strip, Int(250*1.8)=450 pixels for the
                        ' example.
                        lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                        If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                            Resultado.Codigo = EResultado.ErrorImagen
                            oGdPictureImaging.ReleaseGdPictureImage(lID)
                            Return Resultado
                        End If

                        oGdPictureImaging.ResetROI()
                        oGdPictureImaging.FxStretchContrast(lID)
                        oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
                        oGdPictureImaging.SetROI(5, oGdPictureImaging.GetHeight(lID) - iHeigth, Int(iLeft * 1.8), iHeigth - 1)

                        Resultado = OCRDoc(lID, strOCRResultado, 2, 16, 55, cteCaracteresOCR,
                                           OCRContext.OCRContextGlobalImage)
                        oGdPictureImaging.ResetROI()
                        arrOcr = strOCRResultado.Split(vbCrLf)
                        OExtranjero.ObtenerDatos_NIEA_Numero(arrOcr)
                        oGdPictureImaging.ReleaseGdPictureImage(lID)
                    End If


                End If
            Else
                oGdPictureImaging.ReleaseGdPictureImage(lID)
            End If

        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        Return Resultado
    End Function

    ''' <summary>
    '''     GetDniEspPlastificado
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenerDniPlastificado(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer,
                                           Optional ImageIDCaraB As Integer = 0) As Resultado
        ' Dispatches a Spanish plastic DNI. Face A is read as a back or front according to its
        ' known type; face B is read as a front when its type is Nada, otherwise as a back. A back
        ' reported as ImagenVolteada is rotated 180 degrees with RotarDocumentoidentidad, True for
        ' face A and False for face B, and read once more, and the second result stands.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        Try


            If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.DNICaraB Then
                Resultado = ObtenerDniPlastificado_CaraB(ResDocIdentidad, ImageIDCaraA)
                If Resultado.Codigo = EResultado.ImagenVolteada Then
                    Dim oRotarIm As New RotarDocumentoidentidad(ResDocIdentidad, True)
                    Resultado = oRotarIm.RotarCara180Grados(ImageIDCaraA)

                    Resultado = ObtenerDniPlastificado_CaraB(ResDocIdentidad, ImageIDCaraA)
                End If
            Else
                Resultado = ObtenerDniPlastificado_CaraA(ResDocIdentidad, ImageIDCaraA)
            End If


            If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then
                If ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.Nada Then
                    Resultado = ObtenerDniPlastificado_CaraA(ResDocIdentidad, ImageIDCaraB)
                Else
                    Resultado = ObtenerDniPlastificado_CaraB(ResDocIdentidad, ImageIDCaraB)
                    If Resultado.Codigo = EResultado.ImagenVolteada Then
                        Dim oRotarIm As New RotarDocumentoidentidad(ResDocIdentidad, False)
                        Resultado = oRotarIm.RotarCara180Grados(ImageIDCaraB)

                        Resultado = ObtenerDniPlastificado_CaraB(ResDocIdentidad, ImageIDCaraB)
                    End If
                End If
            End If
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        Return Resultado
    End Function
    ''' <summary>
    '''     ObtenerDNI plastificado a partir de la cara A
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenerDniPlastificado_CaraA(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer,
                                                 Optional ImageIDCaraB As Integer = 0) As Resultado
        Dim lID As Integer
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Dim strOCRLecturaCaraA As String = ""


        Try
            lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
            If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                Resultado.Codigo = EResultado.ErrorImagen
                Resultado.Texto = "Error al convertir la cara A del documento. Error de memoria"
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                Return Resultado
            End If

            oGdPictureImaging.ResetROI()
            ' Contrast 10 before binarisation; the sizes come from TamannosFuenteOCR for DNI
            ' fronts (False flag).
            oGdPictureImaging.SetContrast(lID, 10)
            oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)

            Dim arrOCRCaraA() As String
            Dim ODniA As ClassDNIObtenerDatos
            Dim oTam As New TamannosFuenteOCR
            Dim minTam As Integer = 18
            Dim maxTam As Integer = 34
            oTam.ObtenerTamannoFuenteOCR(ntnTipoDocumento.DNI, False)
            minTam = oTam.intMinAnchoFuenteOCR
            maxTam = oTam.intMaxAltoFuenteOCR
            Resultado = OCRDoc(lID, strOCRLecturaCaraA, 2, minTam, maxTam, cteCaracteresOCR,
                               OCRContext.OCRContextGlobalImage)
            ' AndAlso binds tighter than OrElse: retry when there are fewer than 20 characters, or
            ' fewer than 50 for mobile images. So 35 characters triggers a retry only for a mobile
            ' image, which also gets brightness -10 before the stretch.
            If String.IsNullOrEmpty(strOCRLecturaCaraA) OrElse strOCRLecturaCaraA.Length < 20 OrElse
               glProcesarArchivosdeMovil AndAlso strOCRLecturaCaraA.Length < 50 Then
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                oGdPictureImaging.ResetROI()
                If glProcesarArchivosdeMovil Then
                    oGdPictureImaging.SetBrightness(lID, -10)
                    oGdPictureImaging.FxStretchContrast(lID)
                    oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
                Else
                    oGdPictureImaging.FxStretchContrast(lID)
                    oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)
                End If

                Resultado = OCRDoc(lID, strOCRLecturaCaraA, 2, minTam, maxTam, cteCaracteresOCR,
                                   OCRContext.OCRContextGlobalImage)
            End If
            arrOCRCaraA = strOCRLecturaCaraA.Replace("IDESP", "").Split(vbCrLf)
            arrOCRCaraA = strOCRLecturaCaraA.Split(vbCrLf)
            arrOCRCaraA = LimpiarArrayOCR(arrOCRCaraA)

            ' Parses only when some text exists; otherwise the OCRDoc result is returned as it is.
            If Not String.IsNullOrEmpty(strOCRLecturaCaraA) Then
                ODniA = New ClassDNIObtenerDatos(ResDocIdentidad)
                Resultado = ODniA.ObtenerDatosDniA(arrOCRCaraA)
            End If

            oGdPictureImaging.ReleaseGdPictureImage(lID)
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        oGdPictureImaging.ReleaseGdPictureImage(lID)
        Return Resultado
    End Function
    ''' <summary>
    '''     ObtenerDNI plastificado a partir de la cara B
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenerDniPlastificado_CaraB(ByRef ResDocIdentidad As ntnDocumentoIdentidad,
                                                 ImageIDCaraB As Integer) As Resultado
        ' Reads a DNI back with contrast 10 first, then with stretch contrast when the read has
        ' six lines or fewer. After each read, EstaVolteado180Grados can end the reading with
        ' ImagenVolteada. Suspicious first lines lead to segmentation or a taller re-read before
        ' ObtenerDatosDniB parses.
        Dim lID As Integer
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Dim StROCRLecturaCaraA As String = ""

        Try

            Dim arrOCRCaraA() As String

            Dim lID2 As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
            If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                Resultado.Codigo = EResultado.ErrorImagen
                Resultado.Texto = "Error al convertir la cara B del documento. Error de memoria"
                oGdPictureImaging.ReleaseGdPictureImage(lID2)
                Return Resultado
            End If
            oGdPictureImaging.ResetROI()
            oGdPictureImaging.SetContrast(lID2, 10)
            oGdPictureImaging.FxBlackNWhite(lID2, BitonalReduction.BitonalReductionFine)
            StROCRLecturaCaraA = ""
            ReDim arrOCRCaraA(0)
            Dim oTam As New TamannosFuenteOCR
            Dim minTam As Integer = 18
            Dim maxTam As Integer = 45
            ' Sizes from TamannosFuenteOCR for the DNI back (True flag), replacing the defaults of
            ' 18 and 45.
            oTam.ObtenerTamannoFuenteOCR(ntnTipoDocumento.DNI, True)
            minTam = oTam.intMinAnchoFuenteOCR
            maxTam = oTam.intMaxAltoFuenteOCR
            Resultado = OCRDoc(lID2, StROCRLecturaCaraA, 2, minTam, maxTam, cteCaracteresOCR,
                               OCRContext.OCRContextGlobalImage)
            arrOCRCaraA = StROCRLecturaCaraA.Replace("IDESP", "").Split(vbCrLf)
            arrOCRCaraA = LimpiarArrayOCR_DNIB(arrOCRCaraA)
            ' An upside-down back returns at once so the dispatcher can rotate it and call again.
            If EstaVolteado180Grados(arrOCRCaraA) Then
                Resultado.Codigo = EResultado.ImagenVolteada
                oGdPictureImaging.ReleaseGdPictureImage(lID2)
                Return Resultado
            End If
            ' Six cleaned lines or fewer counts as a weak read and triggers a fresh clone with
            ' stretch contrast.
            If arrOCRCaraA.Length <= 6 Then
                oGdPictureImaging.ReleaseGdPictureImage(lID2)

                lID2 = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)

                oGdPictureImaging.FxStretchContrast(lID2)
                oGdPictureImaging.FxBlackNWhite(lID2, BitonalReduction.BitonalReductionFine)
                StROCRLecturaCaraA = ""

                ReDim arrOCRCaraA(0)
                Resultado = OCRDoc(lID2, StROCRLecturaCaraA, 2, minTam, maxTam, cteCaracteresOCR,
                                   OCRContext.OCRContextGlobalImage)
                arrOCRCaraA = StROCRLecturaCaraA.Replace("IDESP", "").Split(vbCrLf)
                arrOCRCaraA = LimpiarArrayOCR_DNIB(arrOCRCaraA)
                If EstaVolteado180Grados(arrOCRCaraA) Then
                    Resultado.Codigo = EResultado.ImagenVolteada
                    oGdPictureImaging.ReleaseGdPictureImage(lID2)
                    Return Resultado
                End If
            End If

            Try
                ' Same first-line test as in ObtenerDniNiePlastificado. With fewer than three
                ' lines the indexing throws and the inner Catch records General, but parsing still
                ' runs below and replaces that result.
                If (arrOCRCaraA(0).IndexOf("QQ") >= 0 OrElse arrOCRCaraA(0).IndexOf("EE") >= 0) OrElse
                   Not EsCadenaSoloLetras(arrOCRCaraA(0).Substring(0, 1)) OrElse
                   Not EsCadenaSoloLetras(arrOCRCaraA(1).Substring(0, 1)) OrElse
                   Not EsCadenaSoloLetras(arrOCRCaraA(2).Substring(0, 2)) Then


                    ' Segmentador_DNI_CaraB splits the processed clone into quadrants; the
                    ' quadrant at index 1 is read with heights 18 to 28, and
                    ' AnnadirArrayOCRLineasICAO_DniB adds its lines to the first read.
                    Dim oSegmentador As New Segmentador_DNI_CaraB(oGdPictureImaging)
                    oSegmentador.PunteroAImagen = lID2
                    Dim lstCuadrantes As List(Of Cuadrante) = oSegmentador.Segmentar()

                    If lstCuadrantes.Count >= 1 Then
                        'Obtemos imagen del  cuadrante para su lectura
                        oGdPictureImaging.SetROI(lstCuadrantes(1).Left, lstCuadrantes(1).Top, lstCuadrantes(1).Width,
                                                 lstCuadrantes(1).Height)

                        Resultado = OCRDoc(lID2, StROCRLecturaCaraA, 2, 18, 28, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)
                        oGdPictureImaging.ResetROI()
                        Dim ArrayOCRAux() As String
                        ArrayOCRAux = StROCRLecturaCaraA.Split(vbCrLf)
                        ArrayOCRAux = LimpiarArrayOCR_DNIB(ArrayOCRAux)


                        arrOCRCaraA = AnnadirArrayOCRLineasICAO_DniB(arrOCRCaraA, ArrayOCRAux)
                    Else

                        ' With no quadrants, the fallback re-reads with minimum height 27 and
                        ' combines both reads, as the other DNI back readers do.
                        Resultado = OCRDoc(lID2, StROCRLecturaCaraA, 2, 27, 34, cteCaracteresOCR,
                                           OCRContext.OCRContextGlobalImage)
                        Dim arrOCRCaraA2() As String = StROCRLecturaCaraA.Replace("IDESP", "").Split(vbCrLf)
                        arrOCRCaraA2 = LimpiarArrayOCR_DNIB(arrOCRCaraA2)

                        arrOCRCaraA = LimpiarArrayOCRColumnaTituloDobleOCRDniB(arrOCRCaraA, arrOCRCaraA2)
                        arrOCRCaraA = LimpiarArrayOCRColumnaTituloDniB(arrOCRCaraA)
                    End If
                End If
            Catch ex As Exception
                Resultado.Codigo = EResultado.General
                Resultado.Texto = ex.Message
            End Try

            ' Parsing runs whatever happened in the block above, using the lines arrOCRCaraA holds
            ' at this point.
            Dim ODniA As New ClassDNIObtenerDatos(ResDocIdentidad)
            Resultado = ODniA.ObtenerDatosDniB(arrOCRCaraA)

            oGdPictureImaging.ReleaseGdPictureImage(lID2)
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        oGdPictureImaging.ReleaseGdPictureImage(lID)
        Return Resultado
    End Function

    ''' <summary>
    '''     detectamos orientacion del texto
    ''' </summary>
    ''' <param name="pIDImagen"></param>
    ''' <returns></returns>
    Public Function GetOrientacionOCR(pIDImagen As Integer) As Integer
        ' Estimates text orientation from an area 300 wide and 800 high at the top left, converted
        ' to 1 bit with ConvertTo1BppAT at level 100. Each of the four calls passes i as the last
        ' argument; the loop stops at the first result other than 0 and 180, otherwise it returns
        ' the fourth call's result.
        Dim intOrientacion As Integer = 0

        ''Cogemos solo la parte superior izq de la imagen

        Dim ImagenArea As Integer = oGdPictureImaging.CreateClonedGdPictureImageArea(pIDImagen, 0, 0, 300, 800)

        oGdPictureImaging.ConvertTo1BppAT(ImagenArea, 100)

        For i As Integer = 1 To 4
            intOrientacion = oGdPictureImaging.OCRTesseractGetOrientation(ImagenArea, "spa", RutaMotorOCRspa, i)
            If intOrientacion <> 0 AndAlso intOrientacion <> 180 Then
                Exit For
            End If
        Next

        oGdPictureImaging.ReleaseGdPictureImage(ImagenArea)
        Return intOrientacion
    End Function
    ''' <summary>
    '''     Obteneer datos Nie Plastificado
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <returns></returns>
    Public Function ObtenerNiePlastificado_CaraA(ByRef ResDocIdentidad As ntnDocumentoIdentidad,
                                                 ImageIDCaraA As Integer,
                                                 Optional ImageIDCaraB As Integer = 0) As Resultado
        ' Same scheme as ObtenerNIE_CaraA, but the first read covers almost the whole face: for
        ' 1000 x 700 the ROI is (5, 116, 994, 579), and the number strip is (5, 560, 343, 139),
        ' its width being Int(1000/3)=333 plus 10.
        Dim lID As Integer
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Dim strOCRLecturaCaraA As String = ""
        Dim arrOCRCaraA() As String
        Dim OExtranjero As Class_NIEObtenerDatos = Nothing

        Try
            lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
            If (oGdPictureImaging.GetStat <> GdPictureStatus.OK) Then
                Resultado.Codigo = EResultado.ErrorImagen
                Resultado.Texto = "Error al convertir la cara A del documento. Error de memoria"
                oGdPictureImaging.ReleaseGdPictureImage(lID)
                Return Resultado
            End If
            oGdPictureImaging.ResetROI()
            ' Contrast 10 first; the short-text retry below uses stretch contrast instead.
            oGdPictureImaging.SetContrast(lID, 10)
            oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)

            Dim arrOCRCaraA2() As String
            'Buscamos obtener por OCR los datos del numerode documento,fecha de caducidad

            Dim width2 As Int32 = Int(oGdPictureImaging.GetWidth(lID) / 3)

            Dim TopNmeroSop As Int32 = Int(oGdPictureImaging.GetHeight(lID) / 6)
            oGdPictureImaging.SetROI(5, TopNmeroSop, oGdPictureImaging.GetWidth(lID) - 6,
                                     oGdPictureImaging.GetHeight(lID) - TopNmeroSop - 5)

            Resultado = OCRDoc(lID, strOCRLecturaCaraA, 2, 18, 34, cteCaracteresOCR, OCRContext.OCRContextGlobalImage)

            ' Fewer than 20 characters triggers a fresh clone with stretch contrast in the same
            ' region.
            If String.IsNullOrEmpty(strOCRLecturaCaraA) OrElse strOCRLecturaCaraA.Length < 20 Then

                oGdPictureImaging.ReleaseGdPictureImage(lID)
                lID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                oGdPictureImaging.ResetROI()

                oGdPictureImaging.FxStretchContrast(lID)

                oGdPictureImaging.FxBlackNWhite(lID, BitonalReduction.BitonalReductionFine)

                oGdPictureImaging.SetROI(5, TopNmeroSop, oGdPictureImaging.GetWidth(lID) - 6,
                                         oGdPictureImaging.GetHeight(lID) - TopNmeroSop - 5)
                Resultado = OCRDoc(lID, strOCRLecturaCaraA, 2, 18, 34, cteCaracteresOCR,
                                   OCRContext.OCRContextGlobalImage)
            End If

            arrOCRCaraA = strOCRLecturaCaraA.Split(vbCrLf)
            arrOCRCaraA = LimpiarArrayOCR(arrOCRCaraA)

            If Not String.IsNullOrEmpty(strOCRLecturaCaraA) Then

                OExtranjero = New Class_NIEObtenerDatos(ResDocIdentidad)
                Resultado = OExtranjero.ObtenerDatos_NIEA(arrOCRCaraA, True)
                ' A valid number leaves via Exit Try, and lID is released by the call after the
                ' Try.
                If Not String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoCaraA) AndAlso
                   ComprobarNumDoc(TipoDNIEnum.NIE, ResDocIdentidad.NumerDocumentoCaraA, "") Then
                    'Si hemos pasado por aqui y se ha obtenido un dni valido ( no significa que sea el del titukar) Significa
                    ' que estamos continuando con el proceso por lo que damos como valido éste doc y dejmos fuera el obtener
                    'los demas datos
                    Exit Try

                Else
                    Dim iLarg As Integer = Int(oGdPictureImaging.GetHeight(lID) / 5)

                    oGdPictureImaging.SetROI(5, oGdPictureImaging.GetHeight(lID) - iLarg, width2 + 10, iLarg - 1)

                    Resultado = OCRDoc(lID, strOCRLecturaCaraA, 2, 16, 55, cteCaracteresOCR,
                                       OCRContext.OCRContextGlobalImage)

                    oGdPictureImaging.ResetROI()
                    arrOCRCaraA2 = strOCRLecturaCaraA.Split(vbCrLf)

                    ' The strip's lines go unclean to ObtenerDatos_NIEA_Numero, which writes into
                    ' the same record through the parser.
                    OExtranjero.ObtenerDatos_NIEA_Numero(arrOCRCaraA2)
                    oGdPictureImaging.ReleaseGdPictureImage(lID)
                End If
            End If

        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try
        oGdPictureImaging.ReleaseGdPictureImage(lID)
        Return Resultado
    End Function

    ''' <summary>
    '''     Obtenemos los datos de un extranjero
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenereNIEPlastificado(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer,
                                             Optional ImageIDCaraB As Integer = 0) As Resultado
        ' Dispatches an old NIE: backs go to Obtener_NieAntiguo_CaraB with one rotate-and-retry on
        ' ImagenVolteada, fronts to ObtenerNiePlastificado_CaraA.
        ' Class_ExtranjTomaDecisiones.TomaDecisiones runs after a front when there is only one
        ' face, and after face B when face B is a front.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        Dim oNieAntiguoCaraB As New Obtener_NieAntiguo_CaraB
        Dim oTomaDecisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
        Try
            If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.NIEAntiguoCaraB Then
                ' The helper receives ResDocIdentidad through its property before each call.
                oNieAntiguoCaraB.ResDocIdentidad = ResDocIdentidad
                Resultado = oNieAntiguoCaraB.Obtener_Datos_NieAntiguo_CaraB(ImageIDCaraA)
                If Resultado.Codigo = EResultado.ImagenVolteada Then
                    Dim oRotarIm As New RotarDocumentoidentidad(ResDocIdentidad, True)
                    Resultado = oRotarIm.RotarCara180Grados(ImageIDCaraA)

                    Resultado = oNieAntiguoCaraB.Obtener_Datos_NieAntiguo_CaraB(ImageIDCaraA)

                End If
            Else ' Si es caraA 180*
                Resultado = ObtenerNiePlastificado_CaraA(ResDocIdentidad, ImageIDCaraA)
                ' A flipped front returns at once, leaving face B unread.
                If Resultado.Codigo = EResultado.ImagenVolteada Then
                    Return Resultado
                End If
                ' TomaDecisiones runs here only when no face B will follow, so it sees face A's
                ' data alone.
                If ProcesarUnaSolaCara OrElse IsNothing(ImageIDCaraB) OrElse
                   ImageIDCaraB = 0 Then oTomaDecisiones.TomaDecisiones()
            End If


            If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then
                If ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.NIEAntiguoCaraA Then
                    Resultado = ObtenerNiePlastificado_CaraA(ResDocIdentidad, ImageIDCaraB)
                    ' With two faces, TomaDecisiones runs after the front on face B has been read.
                    oTomaDecisiones.TomaDecisiones()

                Else ' Si es caraA 180*
                    oNieAntiguoCaraB.ResDocIdentidad = ResDocIdentidad
                    Resultado = oNieAntiguoCaraB.Obtener_Datos_NieAntiguo_CaraB(ImageIDCaraB)

                    If Resultado.Codigo = EResultado.ImagenVolteada Then
                        Dim oRotarIm As New RotarDocumentoidentidad(ResDocIdentidad, False)
                        Resultado = oRotarIm.RotarCara180Grados(ImageIDCaraB)

                        Resultado = oNieAntiguoCaraB.Obtener_Datos_NieAntiguo_CaraB(ImageIDCaraB)
                    End If
                End If
            End If
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try

        Return Resultado
    End Function

    ''' <summary>
    '''     Obtenemos los datos de un extranjero
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenereePermisoResidencia(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer,
                                               Optional ImageIDCaraB As Integer = 0) _
        As Resultado
        ' Same dispatch for the electronic residence permit, using its own front and back readers.
        ' A flipped front returns early only in single-face mode or when there is no face B, and
        ' TomaDecisiones runs as in ObtenereNIEPlastificado.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        Dim oCaraB As New Obtener_ePermisoResidencia_CaraB
        Dim oCaraA As New Obtener_ePermisoResidencia_CaraA

        Dim oTomaDecisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
        Try
            If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.ePermisoRedidenciaCaraB Then
                ' The back reader receives ResDocIdentidad before reading and again before the
                ' retry on the rotated image.
                oCaraB.ResDocIdentidad = ResDocIdentidad
                Resultado = oCaraB.Obtener_Datos_ePResidencia_CaraB(ImageIDCaraA)
                If Resultado.Codigo = EResultado.ImagenVolteada Then
                    Dim oRotarIm As New RotarDocumentoidentidad(ResDocIdentidad, True)
                    Resultado = oRotarIm.RotarCara180Grados(ImageIDCaraA)

                    Resultado = oCaraB.Obtener_Datos_ePResidencia_CaraB(ImageIDCaraA)
                End If
            Else
                oCaraA.ResDocIdentidad = ResDocIdentidad
                Resultado = oCaraA.Obtener_Datos_ePResidencia_CaraA(ImageIDCaraA)
                If ProcesarUnaSolaCara OrElse IsNothing(ImageIDCaraB) OrElse ImageIDCaraB = 0 Then
                    If Resultado.Codigo = EResultado.ImagenVolteada Then Return Resultado
                    oTomaDecisiones.TomaDecisiones()
                End If
            End If

            If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then
                If ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.ePermisoRedidenciaCaraA Then
                    oCaraA.ResDocIdentidad = ResDocIdentidad
                    Resultado = oCaraA.Obtener_Datos_ePResidencia_CaraA(ImageIDCaraB)
                    oTomaDecisiones.TomaDecisiones()

                Else ' Si es caraA 180*
                    oCaraB.ResDocIdentidad = ResDocIdentidad
                    Resultado = oCaraB.Obtener_Datos_ePResidencia_CaraB(ImageIDCaraB)

                    If Resultado.Codigo = EResultado.ImagenVolteada Then
                        Dim oRotarIm As New RotarDocumentoidentidad(ResDocIdentidad, False)
                        Resultado = oRotarIm.RotarCara180Grados(ImageIDCaraB)

                        Resultado = oCaraB.Obtener_Datos_ePResidencia_CaraB(ImageIDCaraB)
                    End If
                End If
            End If
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try

        Return Resultado
    End Function

    ''' <summary>
    '''     obtener Datos NIE
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenerNIE(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer,
                               Optional ImageIDCaraB As Integer = 0) As Resultado
        ' Same dispatch for the current NIE, including the student card types NIEEstudianteCaraA
        ' and NIEEstudianteCaraB; fronts use ObtenerNIE_CaraA and backs use
        ' Obtener_NieAntiguo_CaraB.
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        Dim oNieAntiguoCaraB As New Obtener_NieAntiguo_CaraB
        Dim oTomaDecisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
        Try
            If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.NIECaraB OrElse
               ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.NIEEstudianteCaraB Then
                oNieAntiguoCaraB.ResDocIdentidad = ResDocIdentidad
                Resultado = oNieAntiguoCaraB.Obtener_Datos_NieAntiguo_CaraB(ImageIDCaraA)
                If Resultado.Codigo = EResultado.ImagenVolteada Then
                    Dim oRotarIm As New RotarDocumentoidentidad(ResDocIdentidad, True)
                    Resultado = oRotarIm.RotarCara180Grados(ImageIDCaraA)

                    Resultado = oNieAntiguoCaraB.Obtener_Datos_NieAntiguo_CaraB(ImageIDCaraA)

                End If
            Else ' Si es caraA 180*
                Resultado = ObtenerNIE_CaraA(ResDocIdentidad, ImageIDCaraA)
                If Resultado.Codigo = EResultado.ImagenVolteada Then
                    Return Resultado
                End If
                ' TomaDecisiones runs after the front only when no face B will follow.
                If ProcesarUnaSolaCara OrElse IsNothing(ImageIDCaraB) OrElse
                   ImageIDCaraB = 0 Then oTomaDecisiones.TomaDecisiones()
            End If


            If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then
                If ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.NIECaraA OrElse
                   ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.NIEEstudianteCaraA Then
                    Resultado = ObtenerNIE_CaraA(ResDocIdentidad, ImageIDCaraB)
                    oTomaDecisiones.TomaDecisiones()

                Else ' Si es caraA 180*
                    oNieAntiguoCaraB.ResDocIdentidad = ResDocIdentidad
                    Resultado = oNieAntiguoCaraB.Obtener_Datos_NieAntiguo_CaraB(ImageIDCaraB)

                    If Resultado.Codigo = EResultado.ImagenVolteada Then
                        Dim oRotarIm As New RotarDocumentoidentidad(ResDocIdentidad, False)
                        Resultado = oRotarIm.RotarCara180Grados(ImageIDCaraB)

                        Resultado = oNieAntiguoCaraB.Obtener_Datos_NieAntiguo_CaraB(ImageIDCaraB)
                    End If

                End If
            End If
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' Obtener Permiso Conducir
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenerPConducir(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer,
                                       Optional ImageIDCaraB As Integer = 0) As Resultado

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Dim oPermiConducirA As New ObtenerPermisoConducirA

        Try
            ' The licence reader receives ResDocIdentidad through its property and reads face A
            ' only; an exception becomes EResultado.General.
            oPermiConducirA.ResDocIdentidad = ResDocIdentidad
            oPermiConducirA.Obtener_Datos_PConducir_CaraA(ImageIDCaraA)
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' Obtener Datos NIE Verde
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    Public Function ObtenerNIEVerde(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer,
                                       Optional ImageIDCaraB As Integer = 0) As Resultado

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        Dim oNieVerdeCaraA As New Obtener_NIEVerde_CaraA

        Try
            oNieVerdeCaraA.ResDocIdentidad = ResDocIdentidad
            ' Both face images are handed to Obtener_NIEVerde_CaraA in one call, which decides how
            ' to use each; an exception becomes EResultado.General.
            Resultado = oNieVerdeCaraA.Obtener_Datos_NIEVerde_CaraA(ImageIDCaraA, ImageIDCaraB)
        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try

        Return Resultado
    End Function



End Module
