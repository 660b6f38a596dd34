' Reads the data printed on the front and back of a Spanish electronic ID card (eDNI) from scanned
' images, using OCR through the shared GdPicture imaging object oGdPictureImaging.
' ObtenereDniTarjerta picks a reader for each image from the face type already recorded in
' ResDocIdentidad: the face B reader, with one 180-degree rotation and reread, or
' ObtenereDniTarjertaCaraA. The face A reader does a first OCR over regions of a cloned image.
' When validation fails it runs numbered fallback passes, each with different filters on a cropped
' area. Each pass parses into a fresh ntnDocumentoIdentidad and merges that into the caller's
' document, which is passed ByRef and updated in place. The support number is settled by voting
' character by character across several filtered readings. Exceptions are caught and reported
' through Resultado.Codigo and Texto, and every filter in this module acts on cloned images.
Imports GdPicture9

Module ModOCRDNIe20

    ''' <summary>
    ''' Module-level OCR font bounds. ObtenereDniTarjertaCaraA declares locals with the same names
    ''' that hide these, so within this module only ObtenereDniTarjerta20CaraAOtrasPasadas reads
    ''' these fixed values.
    ''' </summary>
    Private intMinAnchoFuenteOCR As Integer = 18
    Private intMaxAltoFuenteOCR As Integer = 36


    ''' <summary>
    ''' ImageIDCaraB defaults to 0, meaning no second image. The result is the Resultado of the last
    ''' reader or decision step that ran. An ImagenVolteada from face A is returned at once, without
    ''' reading the second image.
    ''' </summary>
    Public Function ObtenereDniTarjerta(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer, Optional ImageIDCaraB As Integer = 0) As Resultado
        Dim Res As New Resultado
        Res.Codigo = EResultado.Correcto
        ' One face B reader serves both images, and its ResDocIdentidad property is set just
        ' before each call. The decision object is bound to the same document, so its results land
        ' directly in the caller's data.
        Dim oObtener_eDNI_CaraB As New Obtener_eDNI_CaraB
        Dim DecisoneseDNI20 As New ClassDNITomaDecisiones(ResDocIdentidad)

        Try

            ' The front image was classified as face B, so it goes to the face B reader. If that
            ' reader reports ImagenVolteada, the image is rotated 180 degrees once and read again,
            ' and the second reading's result is final whatever it is.
            If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNICaraB Then

                ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNICaraB

                oObtener_eDNI_CaraB.ResDocIdentidad = ResDocIdentidad
                Res = oObtener_eDNI_CaraB.Obtener_Datos_eDni_CaraB(ImageIDCaraA)

                If Res.Codigo = EResultado.ImagenVolteada Then
                    ' The Boolean given to RotarDocumentoidentidad is True when rotating the front
                    ' image here and False for the back image below.
                    Dim oRotar As New RotarDocumentoidentidad(ResDocIdentidad, True)
                    Res = oRotar.RotarCara180Grados(ImageIDCaraA)
                    Res = oObtener_eDNI_CaraB.Obtener_Datos_eDni_CaraB(ImageIDCaraA)
                End If

            Else
                ' An upside-down face A is returned straight away so the caller can rotate and
                ' retry; in that case neither the decision step nor the second image is processed.
                Res = ObtenereDniTarjertaCaraA(ResDocIdentidad, ImageIDCaraA)

                If Res.Codigo = EResultado.ImagenVolteada Then Return Res

                ' With no usable second image, or in single-face mode, the cross-field decisions
                ' are made from face A data alone.
                If ProcesarUnaSolaCara = True OrElse IsNothing(ImageIDCaraB) = True OrElse ImageIDCaraB = 0 Then
                    DecisoneseDNI20.TomaDecisionesSoloAeDNI2030()
                End If

            End If

            ' The second image's reader is chosen from TipoDeDocumentoReverso. A face A on the
            ' back is read as face A and decided alone; otherwise it is read as face B, with one
            ' rotation retry as for the front.
            If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then

                If ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.eDNICaraA Then
                    Res = ObtenereDniTarjertaCaraA(ResDocIdentidad, ImageIDCaraB)
                    DecisoneseDNI20.TomaDecisionesSoloAeDNI2030()
                Else
                    oObtener_eDNI_CaraB.ResDocIdentidad = ResDocIdentidad
                    Res = oObtener_eDNI_CaraB.Obtener_Datos_eDni_CaraB(ImageIDCaraB)

                    If Res.Codigo = EResultado.ImagenVolteada Then
                        Dim oRotar As New RotarDocumentoidentidad(ResDocIdentidad, False)
                        Res = oRotar.RotarCara180Grados(ImageIDCaraB)
                        Res = oObtener_eDNI_CaraB.Obtener_Datos_eDni_CaraB(ImageIDCaraB)
                    End If

                    ' Face B dates that are filled but not parseable by IsDate are sent to the
                    ' decision helpers, which choose between the candidate readings.
                    ' LimpiarFechasNoValidas then runs every time face B is read as the second
                    ' image.
                    If (Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso Not IsDate(ResDocIdentidad.FechaCaducidad)) OrElse
                    (Not String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) AndAlso Not IsDate(ResDocIdentidad.FechaExpedicion)) Then
                        DecidirFechaExpedYCaducidad(ResDocIdentidad)
                    End If

                    If Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso Not IsDate(ResDocIdentidad.FechaNacimiento) Then
                        DecidirEntreFechasNacimiento(ResDocIdentidad)
                    End If

                    LimpiarFechasNoValidas(ResDocIdentidad)

                End If

            End If

        Catch ex As Exception
            ' The document keeps any fields filled before the exception; only the result code and
            ' message record the failure.
            Res.Codigo = EResultado.General
            Res.Texto = ex.Message
        End Try

        Return Res
    End Function

    ''' <summary>
    ''' Reads face A in stages: a first OCR of the data area and of the document number on a
    ''' filtered clone. If there are too few lines, a second first read with other filters. Then,
    ''' only when validation fails, cascades of filter passes on cropped areas for the data and the
    ''' number, and optional support-number voting. The fallback cascades never leave a failure
    ''' code, so ErrorOCR from them does not reach the caller.
    ''' </summary>
    Public Function ObtenereDniTarjertaCaraA(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer) As Resultado

        Dim Res As New Resultado
        Res.Codigo = EResultado.Correcto
        Dim ImageIDCaraAParaOCR As Integer
        Dim ImageIDCaraADatos As Integer
        Dim Text As String = ""
        Dim ArrDatosOCR, arrOCRNumeroDoc As String()
        Dim oClass_eDNIObtenerDatos As Class_eDNIObtenerDatos
        ' Made before the Try block. Every filter and ROI below works on this clone, so
        ' ImageIDCaraA stays unfiltered for the fresh crops taken from it later.
        ImageIDCaraAParaOCR = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
        Dim ColNumerosSoporteDatos As New Collection

        Try

            ' GetStat reflects the clone just created. A failure is recorded in the code but
            ' processing still continues.
            If oGdPictureImaging.GetStat() <> GdPictureStatus.OK Then
                Res.Codigo = EResultado.ErrorImagen
            End If

            ' The ROI lives on the shared imaging object, so any region left by an earlier call is
            ' cleared before filtering and OCR.
            oGdPictureImaging.ResetROI()

            oGdPictureImaging.FxStretchContrast(ImageIDCaraAParaOCR)
            oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)

            Dim oTamannosFuenteOCR As New TamannosFuenteOCR
            ' These locals start at the same 18 and 36 as the module fields but are replaced by
            ' the bounds TamannosFuenteOCR returns for eDNI.
            Dim intMinAnchoFuenteOCR As Int32 = 18
            Dim intMaxAltoFuenteOCR As Int32 = 36
            oTamannosFuenteOCR.ObtenerTamannoFuenteOCR(ntnTipoDocumento.eDNI, False)
            intMinAnchoFuenteOCR = oTamannosFuenteOCR.intMinAnchoFuenteOCR
            intMaxAltoFuenteOCR = oTamannosFuenteOCR.intMaxAltoFuenteOCR

            Dim izquierdaNIF As Integer
            Dim superiorNIF As Integer
            ' The first ROI skips the left quarter of the card. When the running assembly has the
            ' client name checked here, it also skips a fixed 55-pixel top band; otherwise the top
            ' band is height/11.4. Example 1000x640: left 250, top Int(56.14)=56, ROI (250, 56,
            ' 750, 584).
            If My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente" Then

                izquierdaNIF = Int(oGdPictureImaging.GetWidth(ImageIDCaraAParaOCR) / 4)
                oGdPictureImaging.SetROI(izquierdaNIF, 55, oGdPictureImaging.GetWidth(ImageIDCaraAParaOCR) - izquierdaNIF, oGdPictureImaging.GetHeight(ImageIDCaraAParaOCR) - 55)

            Else

                superiorNIF = Int(oGdPictureImaging.GetHeight(ImageIDCaraAParaOCR) / 11.4)
                izquierdaNIF = Int(oGdPictureImaging.GetWidth(ImageIDCaraAParaOCR) / 4)
                oGdPictureImaging.SetROI(izquierdaNIF, superiorNIF, oGdPictureImaging.GetWidth(ImageIDCaraAParaOCR) - izquierdaNIF, oGdPictureImaging.GetHeight(ImageIDCaraAParaOCR) - superiorNIF)

            End If

            ' OCRDoc writes the recognised text into Text, using the font bounds from
            ' TamannosFuenteOCR.
            Res = OCRDoc(ImageIDCaraAParaOCR, Text, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR)

            oGdPictureImaging.ResetROI()

            ' In single-face mode, "}}" in the text is treated as a card read upside down. The
            ' clone is released here because the early return skips the normal release.
            If ProcesarUnaSolaCara Then
                If Text.Contains("}}") Then
                    Res.Codigo = EResultado.ImagenVolteada
                    oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraAParaOCR)
                    Return Res
                End If
            End If

            ' LimpiarArrayOCR may return Nothing, which the checks further down treat as having no
            ' data lines.
            ArrDatosOCR = Text.Split(vbCrLf)
            ArrDatosOCR = LimpiarArrayOCR(ArrDatosOCR)


            ' A second OCR on the same already-filtered clone reads the bottom fifth, starting at
            ' x=5 and running izquierdaNIF+5 wide. It uses a numeric-sequence context and a
            ' minimum width of 22 to catch the document number. Example 1000x640 with left 250:
            ' ROI (5, 512, 255, 127).
            superiorNIF = Int(oGdPictureImaging.GetHeight(ImageIDCaraAParaOCR) / 5)
            oGdPictureImaging.SetROI(5, oGdPictureImaging.GetHeight(ImageIDCaraAParaOCR) - superiorNIF, izquierdaNIF + 5, superiorNIF - 1)
            Res = OCRDoc(ImageIDCaraAParaOCR, Text, 2, 22, intMaxAltoFuenteOCR, , GdPicture9.OCRContext.OCRNumericSequence)
            oGdPictureImaging.ResetROI()

            ' Unlike the data lines, the number lines are not passed through LimpiarArrayOCR.
            arrOCRNumeroDoc = Text.Split(vbCrLf)


            For x = 0 To ArrDatosOCR.GetUpperBound(0)

            Next

            ' The first clone is released before the variable is reused for the second first-read
            ' clone.
            oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraAParaOCR)

            ' Fewer than four cleaned lines, or none, starts a second first read on a fresh clone.
            ' It uses brightness -10, contrast 40 and black-and-white, and a full-width ROI whose
            ' top margin is 55 pixels or height/10. Its lines replace the earlier ones
            ' unconditionally.
            If ArrDatosOCR Is Nothing OrElse ArrDatosOCR.Length < 4 Then
                ImageIDCaraAParaOCR = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                If oGdPictureImaging.GetStat() <> GdPictureStatus.OK Then
                    Res.Codigo = EResultado.ErrorImagen
                End If

                oGdPictureImaging.ResetROI()

                oGdPictureImaging.SetBrightness(ImageIDCaraAParaOCR, -10)
                oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 40)

                oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)

                If My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente" Then

                    oGdPictureImaging.SetROI(0, 55, oGdPictureImaging.GetWidth(ImageIDCaraAParaOCR), oGdPictureImaging.GetHeight(ImageIDCaraAParaOCR) - 55)

                Else

                    superiorNIF = Int(oGdPictureImaging.GetHeight(ImageIDCaraAParaOCR) / 10)
                    oGdPictureImaging.SetROI(0, superiorNIF, oGdPictureImaging.GetWidth(ImageIDCaraAParaOCR), oGdPictureImaging.GetHeight(ImageIDCaraAParaOCR) - superiorNIF)

                End If


                Res = OCRDoc(ImageIDCaraAParaOCR, Text, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR)

                oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraAParaOCR)

                ArrDatosOCR = Text.Split(vbCrLf)
                ArrDatosOCR = LimpiarArrayOCR(ArrDatosOCR)

                For x = 0 To ArrDatosOCR.GetUpperBound(0)

                Next
            End If

            ' The parser writes face A fields straight into the caller's document.
            oClass_eDNIObtenerDatos = New Class_eDNIObtenerDatos(ResDocIdentidad)

            ' The extra data passes are requested when no lines survived or validation fails.
            ' Single-face mode first runs first-pass decisions and uses
            ' ValidarDatosConTomaDecisiones; two-face mode uses plain ValidarDatos.
            Dim IntentarCaraAOtrasPasadas As Boolean = False
            If Not ArrDatosOCR Is Nothing Then
                Res = oClass_eDNIObtenerDatos.ObtenerDatos_eDniA(ArrDatosOCR)

                If ProcesarUnaSolaCara = True Then
                    Dim DecisoneseDNI20 As New ClassDNITomaDecisiones(ResDocIdentidad)
                    Res = DecisoneseDNI20.TomaDecisioneseDNI2030CaraAPrimeraPasada()

                    If Not ModOCReDNI30.ValidarDatosConTomaDecisiones(ResDocIdentidad) Then
                        IntentarCaraAOtrasPasadas = True
                    End If
                Else
                    If Not ModOCReDNI30.ValidarDatos(ResDocIdentidad) Then
                        IntentarCaraAOtrasPasadas = True
                    End If
                End If

                ' Only a 9-character support number from this read is kept as a vote for the
                ' support-number step.
                If Not String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA) AndAlso ResDocIdentidad.NumeroSoporteCaraA.Length = 9 Then
                    ColNumerosSoporteDatos.Add(ResDocIdentidad.NumeroSoporteCaraA)
                End If

            Else
                IntentarCaraAOtrasPasadas = True

            End If

            If IntentarCaraAOtrasPasadas Then


                ' The crop for the extra passes is either a fixed rectangle (272, 77, 720, 368) or
                ' derived from the size: left W/3.71, width W-left*1.07, top H/8.2, height
                ' top*4.8. Example 1000x640: left 269, width Int(712.17)=712, top 78, height
                ' Int(374.4)=374.
                If My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente" Then

                    ImageIDCaraADatos = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, 272, 77, 720, 368)

                Else

                    izquierdaNIF = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) / 3.71)
                    Dim izquierdaTope As Integer = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) - (izquierdaNIF * 1.07))
                    Dim superiorNIF2 As Integer = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 8.2)
                    superiorNIF = Int(superiorNIF2 * 4.8)

                    ImageIDCaraADatos = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, izquierdaNIF, superiorNIF2, izquierdaTope, superiorNIF)

                End If

                ' Passes 2 to 5 run in order and stop at the first one whose merged result
                ' validates. If all four fail, the code is forced to Correcto so the partial data
                ' merged so far stands and the method carries on.
                Res = ObtenereDniTarjerta20CaraAOtrasPasadas(ResDocIdentidad, ImageIDCaraADatos, 2, ColNumerosSoporteDatos)
                If Res.Codigo <> EResultado.Correcto Then
                    Res = ObtenereDniTarjerta20CaraAOtrasPasadas(ResDocIdentidad, ImageIDCaraADatos, 3, ColNumerosSoporteDatos)
                    If Res.Codigo <> EResultado.Correcto Then
                        Res = ObtenereDniTarjerta20CaraAOtrasPasadas(ResDocIdentidad, ImageIDCaraADatos, 4, ColNumerosSoporteDatos)
                        If Res.Codigo <> EResultado.Correcto Then
                            Res = ObtenereDniTarjerta20CaraAOtrasPasadas(ResDocIdentidad, ImageIDCaraADatos, 5, ColNumerosSoporteDatos)
                            If Res.Codigo <> EResultado.Correcto Then
                                Res.Codigo = EResultado.Correcto
                            End If
                        End If
                    End If
                End If
            End If

            ' The data crop is released before the variable is reused for the number crop.
            oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraADatos)

            IntentarCaraAOtrasPasadas = False
            ' The numeric OCR from the first read is parsed into NumerDocumentoCaraA. If nothing
            ' was read, or ComprobarNumDoc rejects the number, the number passes below run.
            If Not arrOCRNumeroDoc Is Nothing Then
                oClass_eDNIObtenerDatos.ObtenerDatos_eDniA_Numero(arrOCRNumeroDoc)

                If ResDocIdentidad.NumerDocumentoCaraA IsNot Nothing AndAlso ComprobarNumDoc(TipoDNIEnum.eDNI, ResDocIdentidad.NumerDocumentoCaraA) Then

                Else
                    IntentarCaraAOtrasPasadas = True
                End If
            Else
                IntentarCaraAOtrasPasadas = True
            End If

            If IntentarCaraAOtrasPasadas Then

                ' The number crop is the bottom fifth starting at x=5. For 200 DPI originals its
                ' width is half the width minus 1, plus 15. Otherwise it reuses izquierdaNIF as
                ' last set: W/4 from the first read, or W/3.71 if the extra data passes ran.
                ' Example 1000x640 at 200 DPI: (5, 512, 514, 127).
                If glImagenA_DPIOriginales = 200 Then

                    superiorNIF = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 5)
                    izquierdaNIF = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) / 2) - 1
                    ImageIDCaraADatos = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, 5, oGdPictureImaging.GetHeight(ImageIDCaraA) - superiorNIF, izquierdaNIF + 15, superiorNIF - 1)

                Else

                    superiorNIF = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 5)
                    ImageIDCaraADatos = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, 5, oGdPictureImaging.GetHeight(ImageIDCaraA) - superiorNIF, izquierdaNIF + 15, superiorNIF - 1)

                End If


                ' Same 2-to-5 cascade as for the data; when every pass fails the code is forced
                ' back to Correcto.
                Res = ObtenereDniTarjerta20CaraANumDNI(ResDocIdentidad, ImageIDCaraADatos, 2)
                If Res.Codigo <> EResultado.Correcto Then
                    Res = ObtenereDniTarjerta20CaraANumDNI(ResDocIdentidad, ImageIDCaraADatos, 3)
                    If Res.Codigo <> EResultado.Correcto Then
                        Res = ObtenereDniTarjerta20CaraANumDNI(ResDocIdentidad, ImageIDCaraADatos, 4)
                        If Res.Codigo <> EResultado.Correcto Then
                            Res = ObtenereDniTarjerta20CaraANumDNI(ResDocIdentidad, ImageIDCaraADatos, 5)
                            If Res.Codigo <> EResultado.Correcto Then
                                Res.Codigo = EResultado.Correcto
                            End If
                        End If
                    End If
                End If
            End If

            oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraADatos)


            ' Support-number voting runs only when the global flag is on. It gets the support
            ' numbers collected by the first read and the data passes, and its failure never
            ' changes the outcome.
            If glObtenerNumeroSoporteconConfianza Then
                Res = ObtenereDniTarjerta20CaraANumSoporte(ResDocIdentidad, ImageIDCaraA, ColNumerosSoporteDatos)
                If Res.Codigo <> EResultado.Correcto Then
                    Res.Codigo = EResultado.Correcto
                End If
            End If

        Catch ex As Exception
            Res.Codigo = EResultado.General
            Res.Texto = ex.Message
        End Try

        ' These releases sit after the Try block so they also run after a caught exception.
        oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraAParaOCR)
        oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraADatos)

        Return Res
    End Function

    ''' <summary>
    ''' One fallback pass over the cropped data image. NumPasada picks the filters: 2 is contrast
    ''' 170 plus black-and-white; 3 is contrast 140 plus black-and-white; 4 is equalise, contrast
    ''' 10, then Sauvola binarisation; 5 is contrast 2, adaptive threshold, then dilation. Any value
    ''' without a case gets no filter. The result is ErrorOCR when the merged document still fails
    ''' validation, and that is what drives the caller's cascade.
    ''' </summary>
    Private Function ObtenereDniTarjerta20CaraAOtrasPasadas(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer, NumPasada As Integer, ByRef colNumSoporteDatos As Collection) As Resultado

        Dim Res As New Resultado
        Res.Codigo = EResultado.Correcto
        Dim ImageIDCaraAParaOCR As Integer
        Dim Text As String = ""
        Dim ArrDatosOCR() As String

        Try

            ImageIDCaraAParaOCR = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)


            If oGdPictureImaging.GetStat() <> GdPictureStatus.OK Then Res.Codigo = EResultado.ErrorImagen

            Select Case NumPasada
                Case 2
                    oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 170)
                    oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)
                Case 3
                    oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 140)
                    oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)
                Case 4
                    oGdPictureImaging.FxEqualizeIntensity(ImageIDCaraAParaOCR)
                    oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 10)
                    oGdPictureImaging.ConvertTo1BppSauvola(ImageIDCaraAParaOCR, 1)
                Case 5
                    oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 2)
                    oGdPictureImaging.ConvertTo1BppAT(ImageIDCaraAParaOCR)
                    oGdPictureImaging.FxBitonalDilate4(ImageIDCaraAParaOCR)
                Case 6
                    oGdPictureImaging.SetBrightness(ImageIDCaraAParaOCR, -10)
                    oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 40)
                    oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)
            End Select

            ' Uses the module-level font bounds (18 and 36), not the values
            ' ObtenereDniTarjertaCaraA got from TamannosFuenteOCR.
            Res = OCRDoc(ImageIDCaraAParaOCR, Text, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR)

            ArrDatosOCR = Text.Split(vbCrLf)
            ArrDatosOCR = LimpiarArrayOCR(ArrDatosOCR)

            If Not ArrDatosOCR Is Nothing Then

                ' The pass is parsed into a fresh document so its reading reaches the caller's
                ' fields only through the merge helpers below.
                Dim resDNI20 As New ntnDocumentoIdentidad
                Dim oClass_eDNIObtenerDatos As Class_eDNIObtenerDatos
                oClass_eDNIObtenerDatos = New Class_eDNIObtenerDatos(resDNI20)
                Res = oClass_eDNIObtenerDatos.ObtenerDatos_eDniA(ArrDatosOCR)

                ' 9-character support numbers are appended to the caller's ByRef collection, so
                ' the votes add up across passes.
                If Not String.IsNullOrEmpty(resDNI20.NumeroSoporteCaraA) AndAlso resDNI20.NumeroSoporteCaraA.Length = 9 Then
                    colNumSoporteDatos.Add(resDNI20.NumeroSoporteCaraA)
                End If

                ' Single-face mode merges with confidence-based decisions and validates with the
                ' stricter ValidarDatosConTomaDecisiones20; two-face mode merges and validates
                ' with ValidarDatos.
                If ProcesarUnaSolaCara Then
                    DecidirMejoresCamposDatosEDNI30AConDecisiones(ResDocIdentidad, resDNI20)
                    If Not ValidarDatosConTomaDecisiones20(ResDocIdentidad) Then
                        Res.Codigo = EResultado.ErrorOCR
                    End If
                Else
                    DecidirMejoresCamposDatosEDNI30A(ResDocIdentidad, resDNI20)
                    If Not ModOCReDNI30.ValidarDatos(ResDocIdentidad) Then
                        Res.Codigo = EResultado.ErrorOCR
                    End If
                End If
            Else
                Res.Codigo = EResultado.ErrorOCR
            End If

        Catch ex As Exception
            Res.Codigo = EResultado.General
            Res.Texto = ex.Message
        End Try

        oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraAParaOCR)

        Return Res
    End Function
    ''' <summary>
    ''' One pass that reads the document number from the number crop. NumPasada picks the filters: 2
    ''' is contrast 10 plus black-and-white; 3 is contrast 40 plus black-and-white; 4 is
    ''' black-and-white plus dilation; 5 is stretch, Sauvola, then dilation; 6 is stretch, contrast
    ''' 20, then threshold 115. ErrorOCR asks the caller for the next pass.
    ''' </summary>
    Public Function ObtenereDniTarjerta20CaraANumDNI(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer, NumPasada As Integer) As Resultado

        Dim Res As New Resultado
        Res.Codigo = EResultado.Correcto
        Dim ImageIDCaraAParaOCR As Integer
        Dim Text As String = ""

        Try

            ImageIDCaraAParaOCR = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

            Dim strCadenaNum As String


            If oGdPictureImaging.GetStat() <> GdPictureStatus.OK Then Res.Codigo = EResultado.ErrorImagen
            Select Case NumPasada
                Case 2
                    oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 10)
                    oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)
                Case 3
                    oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 40)
                    oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)
                Case 4
                    oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)
                    oGdPictureImaging.FxBitonalDilate4(ImageIDCaraAParaOCR)
                Case 5
                    oGdPictureImaging.FxStretchContrast(ImageIDCaraAParaOCR)
                    oGdPictureImaging.ConvertTo1BppSauvola(ImageIDCaraAParaOCR, 1)
                    oGdPictureImaging.FxBitonalDilate4(ImageIDCaraAParaOCR)
                Case 6
                    oGdPictureImaging.FxStretchContrast(ImageIDCaraAParaOCR)
                    oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 20)
                    oGdPictureImaging.ConvertTo1Bpp(ImageIDCaraAParaOCR, 115)
            End Select
            Dim ArrOCRNumeroDoc() As String

            Text = ""

            ' Minimum width 22 in every case. The numeric-sequence context is used only for 200
            ' DPI originals; other resolutions use OCRDoc's defaults.
            If glImagenA_DPIOriginales = 200 Then
                Res = OCRDoc(ImageIDCaraAParaOCR, Text, 2, 22, , , GdPicture9.OCRContext.OCRNumericSequence)
            Else
                Res = OCRDoc(ImageIDCaraAParaOCR, Text, 2, 22)
            End If


            ' Released right after OCR, since only Text is needed from here on; the release after
            ' the Try block covers exception paths.
            oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraAParaOCR)

            ArrOCRNumeroDoc = Text.Split(vbCrLf)
            ArrOCRNumeroDoc = LimpiarArrayOCR(ArrOCRNumeroDoc)

            ' If cleaning left no lines but some text was read, line breaks are removed and a text
            ' of 9 or more characters is reversed character by character; for example "Z87654321"
            ' becomes "12345678Z". The reversed string is used only if ComprobarNumDoc accepts it,
            ' and then becomes a one-element array.
            If ArrOCRNumeroDoc Is Nothing AndAlso Text IsNot Nothing Then
                Text = Text.Replace(vbCrLf, "")
                If Text.Length >= 9 Then
                    strCadenaNum = String.Empty
                    For Caracter = Text.Length To 1 Step -1

                        strCadenaNum = strCadenaNum & Text(Caracter - 1)
                    Next

                    If ComprobarNumDoc(TipoDNIEnum.eDNI, strCadenaNum) Then
                        ArrOCRNumeroDoc = strCadenaNum.Split(vbCrLf)
                    End If
                End If
            End If

            ' Merge order for the candidate number. First, it replaces the current one if
            ' ComprobarNumDoc accepts it. Second, it fills an empty value. Third, it replaces a
            ' shorter value when it has 9 characters. Fourth, a 9-character candidate is repaired:
            ' its first 8 characters go through ArreglarPosibleNumero and the last through
            ' ArreglarPosibleLetras, and the result is kept only if it checks out. The fourth and
            ' last branches always return ErrorOCR so the cascade keeps trying.
            If Not ArrOCRNumeroDoc Is Nothing Then
                Dim ResDNI20 As New ntnDocumentoIdentidad
                Dim oClass_eDNIObtenerDatos_20 As Class_eDNIObtenerDatos
                oClass_eDNIObtenerDatos_20 = New Class_eDNIObtenerDatos(ResDNI20)
                oClass_eDNIObtenerDatos_20.ObtenerDatos_eDniA_Numero(ArrOCRNumeroDoc)

                If ResDNI20.NumerDocumentoCaraA IsNot Nothing AndAlso ComprobarNumDoc(TipoDNIEnum.eDNI, ResDNI20.NumerDocumentoCaraA) Then
                    ResDocIdentidad.NumerDocumentoCaraA = ResDNI20.NumerDocumentoCaraA
                ElseIf ResDNI20.NumerDocumentoCaraA IsNot Nothing AndAlso ResDocIdentidad.NumerDocumentoCaraA Is Nothing Then
                    ResDocIdentidad.NumerDocumentoCaraA = ResDNI20.NumerDocumentoCaraA
                ElseIf ResDNI20.NumerDocumentoCaraA IsNot Nothing AndAlso ResDNI20.NumerDocumentoCaraA.Length > ResDocIdentidad.NumerDocumentoCaraA.Length AndAlso ResDNI20.NumerDocumentoCaraA.Length = 9 Then
                    ResDocIdentidad.NumerDocumentoCaraA = ResDNI20.NumerDocumentoCaraA
                ElseIf ResDNI20.NumerDocumentoCaraA IsNot Nothing AndAlso ResDNI20.NumerDocumentoCaraA.Length = 9 Then
                    Dim NumeroCorregido As String =
                        ArreglarPosibleNumero(ResDNI20.NumerDocumentoCaraA.Substring(0, 8)) &
                        ArreglarPosibleLetras(ResDNI20.NumerDocumentoCaraA.Substring(8, 1))
                    If ComprobarNumDoc(TipoDNIEnum.eDNI, NumeroCorregido) Then
                        ResDocIdentidad.NumerDocumentoCaraA = NumeroCorregido
                    End If
                    Res.Codigo = EResultado.ErrorOCR
                Else
                    Res.Codigo = EResultado.ErrorOCR
                End If
            Else
                Res.Codigo = EResultado.ErrorOCR
            End If

        Catch ex As Exception
            Res.Codigo = EResultado.General
            Res.Texto = ex.Message
        End Try

        oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraAParaOCR)

        Return Res
    End Function

    ''' <summary>
    ''' Checks presence only: the expiry date, face A birth date, face B sex and the three Bis name
    ''' fields must be non-empty. No format or confidence is checked.
    ''' </summary>
    Public Function ValidarDatosedni20(ByVal pResdocIdentidad As ntnDocumentoIdentidad) As Boolean
        Dim Correcto As Boolean = True

        If String.IsNullOrEmpty(pResdocIdentidad.FechaCaducidad) Then
            Return False
        End If

        If String.IsNullOrEmpty(pResdocIdentidad.FechaNacimientoCaraA) Then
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

        Return Correcto
    End Function

    ''' <summary>
    ''' Copies a field from the second document only when the first one's field is empty, so values
    ''' already present are never overwritten.
    ''' </summary>
    Private Sub DecidirMejoresCamposDatosEDNI20A(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal SegundoDocIdentidad As ntnDocumentoIdentidad)

        If String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioBis) Then
            ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis
        End If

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

    End Sub

    ''' <summary>
    ''' Merges one pass's reading into the main document field by field, using confidences. An empty
    ''' field takes the candidate and re-runs its decision. A candidate that agrees with the decided
    ''' value adds 25 to the confidence. A low-confidence field that disagrees has the candidate
    ''' scored by the matching Decidir helper, and it is taken only if it scores higher. Changed
    ''' dates trigger date reconciliation at the end.
    ''' </summary>
    Private Sub DecidirMejoresCamposDatosEDNI20AConDecisiones(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal SegundoDocIdentidad As ntnDocumentoIdentidad)
        Dim oDecideseDNI20 As New ClassDNITomaDecisiones(ResDocIdentidad)

        Dim EnContradiccion As Boolean = False

        If String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioBis) Then
            ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis
            ModTomaDecisionesGeneral.DecidirNombrePropio(ResDocIdentidad)
        ElseIf ResDocIdentidad.NombrePropioConfianza < 100 AndAlso
                Not String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) AndAlso ResDocIdentidad.NombrePropio = SegundoDocIdentidad.NombrePropioBis Then
            ' Example: the decided name has confidence 50 and this pass reads the same text in
            ' NombrePropioBis, so the confidence becomes 75.
            ResDocIdentidad.NombrePropioConfianza = ResDocIdentidad.NombrePropioConfianza + 25
        ElseIf ResDocIdentidad.NombrePropioConfianza <= 75 AndAlso Not ResDocIdentidad.NombrePropio = SegundoDocIdentidad.NombrePropioBis Then
            ' The name threshold is 75 or less (surnames use under 75). The candidate is scored
            ' only when the current raw reading is empty or the candidate is letters only.
            ' NombrePropioCaraOCRB is cleared whenever this block runs, even if the name is kept.
            If String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioBis) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombrePropioBis)) Then
                DecidirNombrePropio(SegundoDocIdentidad)
                If ResDocIdentidad.NombrePropioConfianza < SegundoDocIdentidad.NombrePropioConfianza Then
                    ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropio
                    ResDocIdentidad.NombrePropio = SegundoDocIdentidad.NombrePropio
                    ResDocIdentidad.NombrePropioConfianza = SegundoDocIdentidad.NombrePropioConfianza
                End If
                ResDocIdentidad.NombrePropioCaraOCRB = String.Empty
            End If
        End If

        If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroBis) Then
            ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimeroBis
            ModTomaDecisionesGeneral.DecidirApellidoPrimero(ResDocIdentidad)
        ElseIf ResDocIdentidad.NombreApellidoPrimeroConfianza < 100 AndAlso
            Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroBis) AndAlso ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimeroBis Then
            ResDocIdentidad.NombreApellidoPrimeroConfianza = ResDocIdentidad.NombreApellidoPrimeroConfianza + 25
        ElseIf ResDocIdentidad.NombreApellidoPrimeroConfianza < 75 AndAlso
            Not ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimeroBis AndAlso
            (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroBis) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroBis) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoPrimeroBis))) Then
            ' A first-surname candidate equal to the current second surname suggests the two
            ' surnames are swapped. It is acted on only below confidence 25; the confidence is
            ' zeroed first so a candidate scoring equal (<=) still wins.
            If ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroBis AndAlso
                SegundoDocIdentidad.NombreApellidoPrimeroBis = ResDocIdentidad.NombreApellidoSegundo Then

                If ResDocIdentidad.NombreApellidoPrimeroConfianza < 25 Then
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
                If ResDocIdentidad.NombreApellidoPrimeroConfianza < SegundoDocIdentidad.NombreApellidoPrimeroConfianza Then
                    ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimero
                    ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimero
                    ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza
                End If
                ResDocIdentidad.NombreApellidoPrimeroOCRB = String.Empty
            End If
        ElseIf ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroBis AndAlso
            SegundoDocIdentidad.NombreApellidoPrimeroBis <> ResDocIdentidad.NombreApellidoSegundo AndAlso
            ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombreApellidoSegundoBis Then

            DecidirApellidoPrimero(SegundoDocIdentidad)
            If SegundoDocIdentidad.NombreApellidoPrimeroConfianza > 75 Then
                ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimero
                ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimero
                ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza
            End If
        End If

        If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoBis) Then
            ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundoBis
            ModTomaDecisionesGeneral.DecidirApellidoSegundo(ResDocIdentidad)
        ElseIf ResDocIdentidad.NombreApellidoSegundoConfianza < 100 AndAlso
            Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoBis) AndAlso ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundoBis Then
            ResDocIdentidad.NombreApellidoSegundoConfianza = ResDocIdentidad.NombreApellidoSegundoConfianza + 25
        ElseIf ResDocIdentidad.NombreApellidoSegundoConfianza < 75 AndAlso
            Not ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundoBis AndAlso
            (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoBis) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoBis) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoSegundoBis))) Then
            DecidirApellidoSegundo(SegundoDocIdentidad)
            If ResDocIdentidad.NombreApellidoSegundoConfianza < SegundoDocIdentidad.NombreApellidoSegundoConfianza Then
                ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundo
                ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundo
                ResDocIdentidad.NombreApellidoSegundoConfianza = SegundoDocIdentidad.NombreApellidoSegundoConfianza
            End If
            ResDocIdentidad.NombreApellidoSegundoOCRB = String.Empty
        ElseIf ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundoBis AndAlso ResDocIdentidad.NombreApellidoSegundo = ResDocIdentidad.NombreApellidoPrimeroBis Then

            ResDocIdentidad.NombreApellidoSegundoConfianza = 0
            DecidirApellidoSegundo(SegundoDocIdentidad)
            If ResDocIdentidad.NombreApellidoSegundoConfianza <= SegundoDocIdentidad.NombreApellidoSegundoConfianza Then
                ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundo
                ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundo

                ResDocIdentidad.NombreApellidoSegundoConfianza = SegundoDocIdentidad.NombreApellidoSegundoConfianza
            End If
        End If

        ' Expiry below confidence 75 that differs from the candidate. The candidate is taken when
        ' the current value is empty, or when it differs ignoring slashes, formats to a valid date
        ' through DarFormatoFeccha, and its fifth character as an integer is below 3. Issue and
        ' expiry are then re-decided together.
        If ResDocIdentidad.FechaCaducidadConfianza < 75 AndAlso Not ResDocIdentidad.FechaCaducidad = SegundoDocIdentidad.FechaCaducidad Then
            If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidad) AndAlso ResDocIdentidad.FechaCaducidad.Replace("/", "") <> SegundoDocIdentidad.FechaCaducidad AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaCaducidad, True)) AndAlso Int(SegundoDocIdentidad.FechaCaducidad.Substring(4, 1)) < 3) Then
                ResDocIdentidad.FechaCaducidad = SegundoDocIdentidad.FechaCaducidad
                ModTomaDecisionesFechas.DecidirFechaExpedYCaducidad(ResDocIdentidad)
                EnContradiccion = True
            End If
        End If

        ' Birth date below confidence 90. The candidate, with digits repaired by
        ' ArreglarPosibleNumero, is put in FechaNacimientoOCRB so DecidirEntreFechasNacimiento can
        ' weigh it. FechaNacimientoCaraA follows the decided date only when that date, without
        ' slashes, equals the candidate. The temporary OCRB value is cleared afterwards so it does
        ' not persist.
        If ResDocIdentidad.FechaNacimientoConfianza < 90 AndAlso Not ResDocIdentidad.FechaNacimientoCaraA = SegundoDocIdentidad.FechaNacimientoCaraA Then
            If String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoCaraA) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimientoCaraA) AndAlso ResDocIdentidad.FechaNacimientoCaraA.Replace("/", "") <> SegundoDocIdentidad.FechaNacimientoCaraA AndAlso IsDate(DarFormatoFeccha(ArreglarPosibleNumero(SegundoDocIdentidad.FechaNacimientoCaraA), True))) Then
                ResDocIdentidad.FechaNacimientoOCRB = ArreglarPosibleNumero(SegundoDocIdentidad.FechaNacimientoCaraA)

                ModTomaDecisionesFechas.DecidirEntreFechasNacimiento(ResDocIdentidad)

                EnContradiccion = True

                If ResDocIdentidad.FechaNacimientoOCRB = ResDocIdentidad.FechaNacimiento.Replace("/", "") Then
                    ResDocIdentidad.FechaNacimientoCaraA = ResDocIdentidad.FechaNacimiento
                End If

                ResDocIdentidad.FechaNacimientoOCRB = String.Empty

            End If
        End If

        ' After any date change, the issue date is rebuilt from expiry and birth date when both
        ' parse and the document is eDNI30 or has no issue date. Dates that still do not parse are
        ' then cleared.
        If EnContradiccion Then

            If Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso IsDate(ResDocIdentidad.FechaCaducidad) AndAlso
                        Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso IsDate(ResDocIdentidad.FechaNacimiento) Then
                If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30 OrElse String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) Then
                    ModTomaDecisionesFechas.ArreglarFechaExpConCaducidadyNacimiento(ResDocIdentidad)
                End If
            End If

            ModTomaDecisionesFechas.LimpiarFechasNoValidas(ResDocIdentidad)

        End If

        ' Sex is filled from the candidate only when empty and below confidence 90, then
        ' re-decided.
        If ResDocIdentidad.SexoConfianza < 90 AndAlso String.IsNullOrEmpty(ResDocIdentidad.SexoCaraB) AndAlso
            Not String.IsNullOrEmpty(SegundoDocIdentidad.SexoCaraB) Then
            ResDocIdentidad.SexoCaraB = SegundoDocIdentidad.SexoCaraB
            ModTomaDecisionesGeneral.DecidirSexo(ResDocIdentidad)
        End If


    End Sub

    ''' <summary>
    ''' Stricter than ValidarDatos: the decided dates, sex and names must be present, and
    ''' confidences must clear thresholds. Expiry and sex need at least 50. A birth date under 50
    ''' fails unless the expiry year is 9999. A name fails at 25 or less, or at 50 or less when a
    ''' related field is also at 25 or less: for example given name 50 with second surname 25 fails,
    ''' while 50 with 50 passes.
    ''' </summary>
    Public Function ValidarDatosConTomaDecisiones20(ByVal pResdocIdentidad As ntnDocumentoIdentidad) As Boolean
        Dim Correcto As Boolean = True

        If ModOCReDNI30.ValidarDatos(pResdocIdentidad) = False Then Return False

        If String.IsNullOrEmpty(pResdocIdentidad.FechaCaducidad) Then Return False
        If String.IsNullOrEmpty(pResdocIdentidad.FechaNacimiento) Then Return False
        If String.IsNullOrEmpty(pResdocIdentidad.Sexo) Then Return False

        If String.IsNullOrEmpty(pResdocIdentidad.NombrePropio) Then Return False
        If String.IsNullOrEmpty(pResdocIdentidad.NombreApellidoSegundo) Then Return False
        If String.IsNullOrEmpty(pResdocIdentidad.NombreApellidoPrimero) Then Return False

        If pResdocIdentidad.FechaCaducidadConfianza < 50 Then Return False

        If pResdocIdentidad.FechaNacimientoConfianza < 50 AndAlso Not String.IsNullOrEmpty(pResdocIdentidad.FechaCaducidad) AndAlso
            Year(pResdocIdentidad.FechaCaducidad) <> 9999 Then Return False

        If pResdocIdentidad.NombrePropioConfianza <= 25 OrElse (pResdocIdentidad.NombrePropioConfianza <= 50 AndAlso pResdocIdentidad.NombreApellidoSegundoConfianza <= 25) Then Return False
        If pResdocIdentidad.NombreApellidoSegundoConfianza <= 25 OrElse (pResdocIdentidad.NombreApellidoSegundoConfianza <= 50 AndAlso pResdocIdentidad.NombrePropioConfianza <= 25) Then Return False
        If pResdocIdentidad.NombreApellidoPrimeroConfianza <= 25 OrElse (pResdocIdentidad.NombreApellidoPrimeroConfianza <= 50 AndAlso pResdocIdentidad.NombrePropioConfianza <= 25) Then Return False

        If pResdocIdentidad.SexoConfianza < 50 Then Return False

        Return Correcto
    End Function

    ''' <summary>
    ''' Votes for the 9-character support number. It crops the support area, runs OCR with filter
    ''' variants 2 to 8, and collects every parsed reading. Those readings, together with
    ''' NumSoporteDatosCol, give votes for the letters and the six digits.
    ''' NumeroSoporteCaraAConfianza starts at 100, loses points for each relaxed rule or doubtful
    ''' correction, and is 0 when the result fails the eDNI20 format check.
    ''' </summary>
    Public Function ObtenereDniTarjerta20CaraANumSoporte(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer, ByVal NumSoporteDatosCol As Collection) As Resultado

        Dim Res As New Resultado
        Res.Codigo = EResultado.Correcto
        Dim ImageIDCaraAParaOCR, ImageIDNumsoporte As Integer
        Dim Text As String = ""
        Dim ArrDatosOCR() As String

        Try


            Dim ColNumerosSoporte As New Collection

            Dim iPuntoCorteNumSop, fPuntoCorteNumSop As Integer


            ' The crop is fixed (235, 332, 275, 70) or derived from the size: left W/4.3, width
            ' W-left*3.12, top H/1.9, height top/4.7. Example 1000x640: (232, 336, 276, 71).
            If My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente" Then

                ImageIDNumsoporte = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, 235, 332, 275, 70)

            Else

                iPuntoCorteNumSop = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) / 4.3)
                fPuntoCorteNumSop = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) - (iPuntoCorteNumSop * 3.12))
                Dim iPuntoSupCorteNumSop As Integer = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 1.9)
                Dim fPuntoSupCorteNumSop As Integer = Int(iPuntoSupCorteNumSop / 4.7)
                ImageIDNumsoporte = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, iPuntoCorteNumSop, iPuntoSupCorteNumSop, fPuntoCorteNumSop, fPuntoSupCorteNumSop)

            End If

            oGdPictureImaging.ResetROI()

            Dim iNumFiltros As Integer = 8
            ' Each filter runs on a fresh clone of the crop. The loop stops at iNumFiltros, so
            ' only cases 2 to 8 run; cases 9 to 13 take effect only if that bound is raised.
            For x = 2 To iNumFiltros

                ImageIDCaraAParaOCR = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDNumsoporte)

                If oGdPictureImaging.GetStat() <> GdPictureStatus.OK Then Res.Codigo = EResultado.ErrorImagen

                oGdPictureImaging.ResetROI()

                Select Case x
                    Case 2
                        oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 170)
                        oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)

                    Case 3
                        oGdPictureImaging.FxSharpen(ImageIDCaraAParaOCR)
                        oGdPictureImaging.FxSharpenMore(ImageIDCaraAParaOCR)
                        oGdPictureImaging.ConvertTo1BppSauvola(ImageIDCaraAParaOCR, 1)
                    Case 4
                        oGdPictureImaging.FxEqualizeIntensity(ImageIDCaraAParaOCR)
                        oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 10)
                        oGdPictureImaging.ConvertTo1BppSauvola(ImageIDCaraAParaOCR, 1)
                    Case 5
                        oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)

                    Case 6
                        oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 20)
                        oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)

                    Case 7
                        oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 170)
                        oGdPictureImaging.FxStretchContrast(ImageIDCaraAParaOCR)
                        oGdPictureImaging.ConvertTo1BppAT(ImageIDCaraAParaOCR)

                    Case 8
                        oGdPictureImaging.SetBrightness(ImageIDCaraAParaOCR, -10)
                        oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 40)
                        oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)

                    Case 9
                        oGdPictureImaging.ConvertTo1Bpp(ImageIDCaraAParaOCR, 150)
                    Case 10
                        oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 180)
                        oGdPictureImaging.ConvertTo1Bpp(ImageIDCaraAParaOCR, 115)
                        oGdPictureImaging.FxBitonalDilate4(ImageIDCaraAParaOCR)

                    Case 11
                        oGdPictureImaging.ConvertTo1BppAT(ImageIDCaraAParaOCR)
                        oGdPictureImaging.AutoDeskew(ImageIDCaraAParaOCR)
                    Case 12
                        oGdPictureImaging.SetContrast(ImageIDCaraAParaOCR, 2)
                        oGdPictureImaging.ConvertTo1BppAT(ImageIDCaraAParaOCR)
                        oGdPictureImaging.FxBitonalDilate4(ImageIDCaraAParaOCR)
                    Case 13
                        oGdPictureImaging.FxStretchContrast(ImageIDCaraAParaOCR)
                        oGdPictureImaging.FxBlackNWhite(ImageIDCaraAParaOCR)
                End Select

                Text = ""

                ' OCR is limited to upper-case letters (with Ñ) and digits, with a minimum width
                ' of 16.
                Res = OCRDoc(ImageIDCaraAParaOCR, Text, 2, 16, , "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ0123456789")
                oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraAParaOCR)

                ArrDatosOCR = Text.Split(vbCrLf)
                ArrDatosOCR = LimpiarArrayOCR(ArrDatosOCR)

                If Not ArrDatosOCR Is Nothing Then
                    For h = 0 To ArrDatosOCR.GetUpperBound(0)

                    Next
                    Dim resDNI20 As New ntnDocumentoIdentidad
                    Dim oClass_eDNIObtenerDatos30 As New Class_eDNI30ObtenerDatos(resDNI20)
                    oClass_eDNIObtenerDatos30.ObtenerDatos_eDniA30_NumeroSoporte(ArrDatosOCR)

                    ' Every non-empty parsed support number is kept, whatever its length; length
                    ' is sorted out in the classification below.
                    If Not String.IsNullOrEmpty(resDNI20.NumeroSoporteCaraA) Then
                        ColNumerosSoporte.Add(resDNI20.NumeroSoporteCaraA)
                    End If

                End If
            Next

            ' Readings are split into three lists. colNumSoporteOcr holds whole readings that pass
            ' the eDNI20 format. colNumSoporteSinletraOcr holds the six-character tail (positions
            ' 3 to 8) of any 9-character reading. colCodigoBarras holds three-letter prefixes. A
            ' non-conforming reading gives a prefix only if it starts with "A" and positions 1 and
            ' 2 are letters.
            Dim colNumSoporteOcr As New List(Of String)
            Dim colNumSoporteSinletraOcr As New List(Of String)
            Dim colCodigoBarras As New List(Of String)
            Dim CodigoBarras As String = String.Empty
            Dim Confianza As Integer = 100
            For Each Numbarras As String In NumSoporteDatosCol

                If EsCadenaNumeroSoportePorFormatoeDNI20(Numbarras) Then
                    colNumSoporteOcr.Add(Numbarras)
                    colNumSoporteSinletraOcr.Add(Numbarras.Substring(3, 6))
                    colCodigoBarras.Add(Numbarras.Substring(0, 3))
                ElseIf Numbarras.Length = 9 Then
                    colNumSoporteSinletraOcr.Add(Numbarras.Substring(3, 6))
                    If Numbarras.StartsWith("A") AndAlso EsCadenaSoloLetras(Numbarras.Substring(1, 2)) Then
                        colCodigoBarras.Add("A" & Numbarras.Substring(1, 2))
                    End If

                End If
            Next

            For Each Numbarras As String In ColNumerosSoporte

                If EsCadenaNumeroSoportePorFormatoeDNI20(Numbarras) Then
                    colNumSoporteOcr.Add(Numbarras)
                    colNumSoporteSinletraOcr.Add(Numbarras.Substring(3, 6))
                    colCodigoBarras.Add(Numbarras.Substring(0, 3))
                ElseIf Numbarras.Length = 9 Then
                    colNumSoporteSinletraOcr.Add(Numbarras.Substring(3, 6))
                    If Numbarras.StartsWith("A") AndAlso EsCadenaSoloLetras(Numbarras.Substring(1, 2)) Then
                        colCodigoBarras.Add("A" & Numbarras.Substring(1, 2))
                    End If

                ElseIf Numbarras.Length < 9 AndAlso Numbarras.Length >= 3 AndAlso EsCadenaSoloLetras(Numbarras.Substring(1, 2)) Then
                    colCodigoBarras.Add("A" & Numbarras.Substring(1, 2))
                End If
            Next

            ' Fallbacks, each lowering confidence. With no prefixes, positions 1 and 2 of any
            ' 9-character reading are used as they are (-5). If there are still none, they are
            ' repaired with ArreglarPosibleLetras from any reading longer than 3 (-5).
            If colCodigoBarras.Count = 0 Then
                For Each Numbarras As String In ColNumerosSoporte
                    If Numbarras.Length = 9 Then
                        colCodigoBarras.Add("A" & Numbarras.Substring(1, 2))
                    End If

                Next
                For Each Numbarras As String In NumSoporteDatosCol
                    If Numbarras.Length = 9 Then
                        colCodigoBarras.Add("A" & Numbarras.Substring(1, 2))
                    End If
                Next
                Confianza = Confianza - 5
            End If

            If colCodigoBarras.Count = 0 Then
                For Each Numbarras As String In ColNumerosSoporte
                    If Numbarras.Length > 3 Then
                        colCodigoBarras.Add("A" & ArreglarPosibleLetras(Numbarras.Substring(1, 2)))
                    End If

                Next
                For Each Numbarras As String In NumSoporteDatosCol
                    If Numbarras.Length > 3 Then
                        colCodigoBarras.Add("A" & ArreglarPosibleLetras(Numbarras.Substring(1, 2)))
                    End If
                Next
                Confianza = Confianza - 5
            End If

            ' With no tails, the tails of all 9-character readings are repaired with
            ' ArreglarPosibleNumero (-10). colNumSoporteOcr is emptied here, which turns off the
            ' corrections below that need whole readings.
            If colNumSoporteSinletraOcr.Count = 0 Then
                colNumSoporteOcr = New List(Of String)
                For Each Numbarras As String In NumSoporteDatosCol
                    If Numbarras.Length = 9 Then
                        CodigoBarras = Numbarras
                        CodigoBarras = ArreglarPosibleNumero(CodigoBarras.Substring(3, 6))
                        colNumSoporteSinletraOcr.Add(CodigoBarras)
                    End If

                Next

                For Each Numbarras As String In ColNumerosSoporte
                    If Numbarras.Length = 9 Then
                        CodigoBarras = Numbarras
                        CodigoBarras = ArreglarPosibleNumero(CodigoBarras.Substring(3, 6))
                        colNumSoporteSinletraOcr.Add(CodigoBarras)
                    End If
                Next
                Confianza = Confianza - 10
            End If

            Dim i As Integer

            i = 0
            ' The first character is always "A". Positions 1 and 2 are the most frequent letter at
            ' that position across the prefixes. If no prefix has a letter there, every character
            ' is repaired with ArreglarPosibleLetras instead (-5). Example: prefixes "AXY", "AXY",
            ' "AKY" give X then Y, so "AXY".
            Dim Letra1numsoporte As String = "A"
            For i = 1 To 2 Step 1
                Dim numberManager As New ListHelper
                For Each Numbarras As String In colCodigoBarras
                    Dim c As Char = Numbarras.Substring(i, 1)
                    If Char.IsLetter(c) Then
                        numberManager.ListaStringEntrada.Add(c)
                    End If
                Next
                If numberManager.ListaStringEntrada.Count = 0 Then
                    Confianza = Confianza - 5
                    For Each Numbarras As String In colCodigoBarras
                        Dim c As Char = ArreglarPosibleLetras(Numbarras.Substring(i, 1))
                        numberManager.ListaStringEntrada.Add(c)
                    Next
                End If
                numberManager.ObtenerListaMasRepetidos()

                Letra1numsoporte = Letra1numsoporte & numberManager.ElementoMasRepetido

            Next

            ' Each of the six digits is the most frequent non-letter at its position, with "Z"
            ' counted as "2" and other letters ignored. For the first five digits, a winning 5 or
            ' 6 becomes 4 when the list from ObtenerListaRepetidas contains 4.
            i = 0
            Dim Seriesperformatadas As String = ""
            For i = 0 To 5 Step 1
                Dim numberManager As New ListHelper
                For Each Numbarras As String In colNumSoporteSinletraOcr
                    Dim c As Char = Numbarras(i)
                    If Char.IsLetter(c) = False Then
                        numberManager.ListaStringEntrada.Add(c)
                    Else
                        If c = "Z" Then
                            numberManager.ListaStringEntrada.Add("2")
                        End If
                    End If
                Next
                numberManager.ObtenerListaMasRepetidos()

                Dim numberRepeat As New ListHelper(numberManager.ListaStringEntrada)
                numberRepeat.ObtenerListaRepetidas()
                If numberRepeat.ListaMasRepetida.Count > 0 AndAlso i < 5 Then
                    If numberManager.ElementoMasRepetido = "5" OrElse numberManager.ElementoMasRepetido = "6" Then
                        If numberRepeat.ListaMasRepetida.Contains("4") Then
                            Seriesperformatadas = Seriesperformatadas & "4"
                        Else
                            Seriesperformatadas = Seriesperformatadas & numberManager.ElementoMasRepetido
                        End If
                    Else
                        Seriesperformatadas = Seriesperformatadas & numberManager.ElementoMasRepetido
                    End If

                ElseIf numberManager.ListaMasRepetida.Count > 1 AndAlso i = 5 Then

                    Dim EncontradoSerieNumsoporte As Boolean = False
                    If colNumSoporteOcr.Count > 0 Then
                        Dim mas20nums As String
                        For Each num In numberManager.ListaMasRepetida
                            mas20nums = Letra1numsoporte & Seriesperformatadas & num
                            If colNumSoporteOcr.Contains(mas20nums) Then
                                Seriesperformatadas = Seriesperformatadas & num
                                EncontradoSerieNumsoporte = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not EncontradoSerieNumsoporte Then
                        Seriesperformatadas = Seriesperformatadas & numberManager.ElementoMasRepetido
                        Confianza = Confianza - 5
                    End If
                Else
                    Seriesperformatadas = Seriesperformatadas & numberManager.ElementoMasRepetido
                End If
            Next

            ResDocIdentidad.NumeroSoporteCaraA = Letra1numsoporte & Seriesperformatadas

            If colNumSoporteOcr.Count > 0 Then

                If ResDocIdentidad.NumeroSoporteCaraA.Substring(2, 1) = "H" Then
                    Dim numsoportedudoso As String = ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "M" & ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)

                    If colNumSoporteOcr.Contains(numsoportedudoso) Then
                        ResDocIdentidad.NumeroSoporteCaraA = numsoportedudoso
                    End If

                    Confianza = Confianza - 5
                End If

                If ResDocIdentidad.NumeroSoporteCaraA.Substring(2, 1) = "I" Then
                    Dim numsoportedudoso As String = ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "M" & ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)

                    If colNumSoporteOcr.Contains(numsoportedudoso) Then
                        ResDocIdentidad.NumeroSoporteCaraA = numsoportedudoso
                    End If

                    Confianza = Confianza - 5
                End If

                If ResDocIdentidad.NumeroSoporteCaraA.Substring(2, 1) = "H" Then
                    Dim numsoportedudoso As String = ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "W" & ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)

                    If colCodigoBarras.Contains(ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "U") Then
                        ResDocIdentidad.NumeroSoporteCaraA = numsoportedudoso
                        Confianza = Confianza - 10
                    End If
                End If

            End If

            ' An H anywhere becomes M only when the whole M version appears among the conforming
            ' readings (-5).
            If Not String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA) AndAlso ResDocIdentidad.NumeroSoporteCaraA.Contains("H") Then
                If colNumSoporteOcr.Contains(ResDocIdentidad.NumeroSoporteCaraA.Replace("H", "M")) Then
                    ResDocIdentidad.NumeroSoporteCaraA = ResDocIdentidad.NumeroSoporteCaraA.Replace("H", "M")
                    Confianza = Confianza - 5
                End If
            End If

            ' A perfect score backed by fewer than three whole conforming readings is lowered to
            ' 95.
            If Confianza = 100 AndAlso colNumSoporteOcr.Count < 3 Then Confianza = Confianza - 5

            If Not EsCadenaNumeroSoportePorFormatoeDNI20(ResDocIdentidad.NumeroSoporteCaraA) Then Confianza = 0

            ResDocIdentidad.NumeroSoporteCaraAConfianza = Confianza

        Catch ex As Exception
            Res.Codigo = EResultado.General
            Res.Texto = ex.Message
        End Try

        oGdPictureImaging.ReleaseGdPictureImage(ImageIDNumsoporte)
        oGdPictureImaging.ReleaseGdPictureImage(ImageIDCaraAParaOCR)

        Return Res
    End Function

    Private Sub DebugRecorte(ImageBinarizadaPrimerPuntoCorte As Integer, ResDocIdentidad As ntnDocumentoIdentidad, numpasa As Integer)

    End Sub

    ''' <summary>
    ''' True only for a non-empty support number that passes the eDNI20 format check.
    ''' </summary>
    Public Function ValidarNumSoporte(ByVal pResdocIdentidad As ntnDocumentoIdentidad) As Boolean
        Dim Correcto As Boolean = True

        If String.IsNullOrEmpty(pResdocIdentidad.NumeroSoporteCaraA) Then Return False

        If Not EsCadenaNumeroSoportePorFormatoeDNI20(pResdocIdentidad.NumeroSoporteCaraA) Then
            Return False
        End If

        Return Correcto
    End Function
    ''' <summary>
    ''' Chooses between two support-number readings. The second is taken if the first is empty. It
    ''' is also taken if it passes the eDNI20 format and the first does not, or passes the general
    ''' format while the first fails eDNI20. Otherwise, with both present, it wins if it is longer
    ''' but at most 9 characters, or if the first contains "/". It also wins if both are 9
    ''' characters with all-letter prefixes and the first's six-character tail is not all digits.
    ''' </summary>
    Private Sub DecidirMejoresNumSoporteEDNI30AConDecisiones(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal SegundoDocIdentidad As ntnDocumentoIdentidad)


        If String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA) AndAlso SegundoDocIdentidad.NumeroSoporteCaraA IsNot Nothing Then
            ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
        ElseIf SegundoDocIdentidad.NumeroSoporteCaraA IsNot Nothing AndAlso EsCadenaNumeroSoportePorFormatoeDNI20(SegundoDocIdentidad.NumeroSoporteCaraA) AndAlso Not EsCadenaNumeroSoportePorFormatoeDNI20(ResDocIdentidad.NumeroSoporteCaraA) Then
            ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
        ElseIf SegundoDocIdentidad.NumeroSoporteCaraA IsNot Nothing AndAlso EsCadenaNumeroSoportePorFormato(SegundoDocIdentidad.NumeroSoporteCaraA) AndAlso Not EsCadenaNumeroSoportePorFormatoeDNI20(ResDocIdentidad.NumeroSoporteCaraA) Then
            ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
        ElseIf SegundoDocIdentidad.NumeroSoporteCaraA IsNot Nothing AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA) Then
            If (SegundoDocIdentidad.NumeroSoporteCaraA.Length > ResDocIdentidad.NumeroSoporteCaraA.Length AndAlso SegundoDocIdentidad.NumeroSoporteCaraA.Length <= 9) OrElse ResDocIdentidad.NumeroSoporteCaraA.Contains("/") Then
                ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
            ElseIf SegundoDocIdentidad.NumeroSoporteCaraA.Length = 9 AndAlso ResDocIdentidad.NumeroSoporteCaraA.Length = 9 AndAlso Not EsCadenaSoloNumeros(ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)) AndAlso
                EsCadenaSoloLetras(SegundoDocIdentidad.NumeroSoporteCaraA.Substring(0, 3)) AndAlso EsCadenaSoloLetras(ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 3)) Then
                ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
            End If
        End If

    End Sub

End Module
