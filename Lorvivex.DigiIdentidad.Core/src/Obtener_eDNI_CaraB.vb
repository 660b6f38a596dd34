''' <summary>
''' Reads the back of an eDNI. A first binarization is segmented, and its OCR sets
''' intCorregirDocTipoCorrecion. That code picks which extra binarize-and-OCR passes run. Each pass
''' fills SegundoDocIdentidad, and its fields replace those in ResDocIdentidad only when they score
''' at least as high.
''' </summary>
Friend Class Obtener_eDNI_CaraB

    Private ImageOriginalColor As Integer
    Private ImageBinarizadaPrimerPuntoCorte As Integer
    Private arrOCR() As String
    Private segmentador As ISegmentador = New Segmentador_eDNI_CaraB(ModComponenteGdPicture.oGdPictureImaging)
    Private res As List(Of Cuadrante)
    Private intCorregirDocTipoCorrecion As Short
    Private imageid3 As Integer = 0
    Public ResDocIdentidad As ntnDocumentoIdentidad 'Voy a guarda los datos obtenidos aquí
    Private SegundoDocIdentidad As ntnDocumentoIdentidad 'Guardaré los datos obtenidos en la segunda vuelta aquí
    Private NumeroDNICorrecto As Boolean
    Private TerceroIcaoOscuro As Boolean = True

    Private vHacerCorreccion As Boolean 'Para saber si el número del DNI tiene que ser igual en ambas caras
    Private intMinAnchoFuenteOCR As Integer = 16
    Private intMaxAltoFuenteOCR As Integer = 45
    Private intMinAnchoFuenteOCR_SoloDatos As Integer = 18
    Private intMaxAltoFuenteOCR_SoloDatos As Integer = 34

    Private AplicarSauviolaCanon As Boolean = False

    Public Function Obtener_Datos_eDni_CaraB(ByVal ImageIDCaraB As Integer) As Resultado

        '----------------------------------------------------------------'
        ' Obtener los datos de un DNI recortado                          '
        ' entrada Imagen del documento recortado y rotado                '
        ' estandar, documento alineado a 0 grados y encuadrado, separado '
        ' del fondo para revolver mejor el recorte                       '
        ' salida Estructura con los datos en formato texto               '
        '----------------------------------------------------------------'
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        ' Only the correction code is reset per call. TerceroIcaoOscuro and AplicarSauviolaCanon
        ' keep whatever the previous call on this instance left.
        intCorregirDocTipoCorrecion = 0

        ' Any exception is caught below and reported as ErrorOCR with its message. The final
        ' release still runs.
        Try
            ImageOriginalColor = ImageIDCaraB

            Resultado = BinarizarImagenPrimerPuntoCorte()
            If Resultado.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                Return Resultado
            End If

            Dim objTamannosFuenteOCR As New TamannosFuenteOCR()
            'Saco el minimo ancho y el máximo alto de la letra
            objTamannosFuenteOCR.ObtenerTamannoFuenteOCR(ntnTipoDocumento.eDNI, True)

            ' These must be copied out before the data-only sizes are requested, because that call
            ' reuses the same two fields.
            intMinAnchoFuenteOCR = objTamannosFuenteOCR.intMinAnchoFuenteOCR
            intMaxAltoFuenteOCR = objTamannosFuenteOCR.intMaxAltoFuenteOCR

            'Saco el minimo ancho y el máximo alto de la letra
            objTamannosFuenteOCR.TamannosOCR_eDNI_CaraB_SoloDatos()

            intMinAnchoFuenteOCR_SoloDatos = objTamannosFuenteOCR.intMinAnchoFuenteOCR
            intMaxAltoFuenteOCR_SoloDatos = objTamannosFuenteOCR.intMaxAltoFuenteOCR

            'Segmento
            segmentador.PunteroAImagen = ImageBinarizadaPrimerPuntoCorte
            res = segmentador.Segmentar()

            ' Top 0 on the first segment means the segmenter found no split between data and ICAO.
            If res(0).Top = 0 Then
                'No segmenta
                intCorregirDocTipoCorrecion = 7
                ProcesarSegundoDatos_e_ICAO_SinSegmentar()

                ' Both images are released here because ImageBinarizadaPrimerPuntoCorte has not
                ' yet been replaced by imageid3.
                If EstaVolteado180Grados(arrOCR) Then
                    Resultado.Codigo = EResultado.ImagenVolteada
                    oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                    oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                    Return Resultado
                End If

                ' From here ImageBinarizadaPrimerPuntoCorte alone holds the handle imageid3 held.
                ' Segmentation now reruns on the whole-image binarization at contrast 80, not the
                ' contrast 10 one.
                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                ImageBinarizadaPrimerPuntoCorte = imageid3
                imageid3 = 0
                segmentador.PunteroAImagen = ImageBinarizadaPrimerPuntoCorte
                res = segmentador.Segmentar()

                ' A split above row 300 on the unsegmented binarization is taken as an upside-down
                ' ICAO and gets code 4. Otherwise the code depends on how the first reading
                ' scored.
                If res(0).Top < 300 Then
                    'El ICAO volteado
                    intCorregirDocTipoCorrecion = 4
                Else
                    ' No document number, or number at 50 with no locality, plus a weak birthplace
                    ' and birth province gives code 6 (data band at contrast 150). Every other
                    ' case gives 7.
                    If ResDocIdentidad.NumeroDocumentoConfianza = 0 OrElse (ResDocIdentidad.NumeroDocumentoConfianza = 50 AndAlso ResDocIdentidad.LocalidadConfianza = 0) Then
                        If ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
                            intCorregirDocTipoCorrecion = 6
                        Else
                            intCorregirDocTipoCorrecion = 7
                        End If
                    Else
                        intCorregirDocTipoCorrecion = 7
                    End If
                End If
            Else
                Resultado = ProcesarPrimeroSegmentado()
            End If

            'Probado
            If imageid3 <> 0 Then oGdPictureImaging.ReleaseGdPictureImage(imageid3)
            imageid3 = 0

            If Resultado.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                Return Resultado
            End If

            'Cuando no hay ni que corregir
            If intCorregirDocTipoCorrecion = 0 Then
                'Pruebo antes de nada si es provincia de nacimiento
                If ResDocIdentidad.LugarNacimientoConfianza = 45 Then
                    ' With code 0 the birthplace strip is binarized at contrast 60.
                    Resultado = ProcesarLugarNacimiento()
                End If

                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Return Resultado
            ElseIf intCorregirDocTipoCorrecion = 11 Then
                'Está todo volteado, devolver
                Resultado.Codigo = EResultado.ImagenVolteada
                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                Return Resultado
            End If

            DebugPrintDatos("eDNI Primera Lectura")

            'Corrige en base al primer resultado
            Select Case intCorregirDocTipoCorrecion
                Case 1
                    'Solo ICAO
                    TerceroIcaoOscuro = False
                    Resultado = ProcesarSegundoICAO()
                    TerceroIcaoOscuro = True
                Case 2
                    'Solo Datos
                    Resultado = ProcesarSegundoDatos()
                Case 3
                    'Datos e ICAO
                    Resultado = ProcesarSegundoDatos_e_ICAO()
                    ' Cases 3, 5 and 7 leave the third pass, if it runs, at contrast 10.
                    TerceroIcaoOscuro = False

                Case 4
                    'Volteado
                    Resultado = ProcesarSegundoDatos_e_ICAO_SinSegmentar()

                Case 5
                    'Datos sin segmentar con nulos
                    Resultado = ProcesarTerceroNulos_e_ICAO()
                    TerceroIcaoOscuro = False
                Case 6
                    'Datos noClaro en Claro
                    Resultado = ProcesarSegundoDatos_150()
                Case 7
                    Resultado = ProcesarDatosOscuro_ICAOClaro()
                    TerceroIcaoOscuro = False
                Case 8
                    'Caso específico - HACER UNA DOBLE LECTURA COMO EN DOCUMENTOS OTRAS COMUNIDADES
                    TerceroIcaoOscuro = True
                    'Solo ICAO
                    Resultado = ProcesarSegundoICAO()
                    ' The ICAO pass ran at contrast 160. Any third pass now uses 10, and only the
                    ' data pass result reaches the check below.
                    TerceroIcaoOscuro = False
                    'Solo Datos
                    If imageid3 <> 0 Then oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                    Resultado = ProcesarSegundoDatos()
                Case 9
                    ' Call discards the returned Resultado, so the check below sees the value
                    ' Resultado had before this case.
                    Call ProcesarDatos_e_ICAO_SinSegmentar_DobleLectura()
                Case 12
                    'Datos sin segmentar con nulos
                    AplicarSauviolaCanon = True
                    'Solo Datos
                    Resultado = ProcesarSegundoDatos()
                Case 13
                    'Datos sin segmentar con nulos
                    AplicarSauviolaCanon = True
                    'Solo Datos e ICAO
                    Resultado = ProcesarSegundoDatos_e_ICAO()

            End Select

            ' ErrorOCR from a correction pass is tolerated. The first reading stands and the code
            ' is reset to Correcto below.
            If Resultado.Codigo <> EResultado.Correcto AndAlso Resultado.Codigo <> EResultado.ErrorOCR Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Return Resultado
            End If

            Resultado.Codigo = EResultado.Correcto

            'Fin primera iteracion Segunda 
            DebugPrintDatos("eDNI Seguda Lectura")

            ' The third pass binarizes the whole image. It uses contrast 200 while the code is 6;
            ' otherwise it uses 160 or 10 according to TerceroIcaoOscuro as the case above left
            ' it.
            If ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
                'Tercera iteracion
                If imageid3 <> 0 Then oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Call ProcesarTerceroNulos_e_ICAO()
                DebugPrintDatos("eDNI Tercera Lectura")
            End If

            ' And binds tighter than OrElse. This reads as confidence 45, or confidence 50
            ' together with a birth province that is a country.
            If ResDocIdentidad.LugarNacimientoConfianza = 45 OrElse
                ResDocIdentidad.LugarNacimientoConfianza = 50 AndAlso
                ResDocIdentidad.ProvinciaNacimientoEsUnPais Then
                'El lugar de nacimiento es una provincia o un País
                If imageid3 <> 0 Then oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Resultado = ProcesarLugarNacimiento()
            End If

            ' Any empty data field, or address, locality and province all weak, triggers one more
            ' full reading with the other data-band binarization.
            If ResDocIdentidad.NombrePadresConfianza = 0 OrElse
                ResDocIdentidad.DomicilioConfianza = 0 OrElse
                ResDocIdentidad.LocalidadConfianza = 0 OrElse
                ResDocIdentidad.ProvinciaConfianza = 0 OrElse
                (ResDocIdentidad.DomicilioConfianza <= 25 AndAlso
                ResDocIdentidad.LocalidadConfianza <= 50 AndAlso
                ResDocIdentidad.ProvinciaConfianza <= 50) Then

                'Caso concreto donde leyendo sin Canon no leía los padres
                If Not AplicarSauviolaCanon Then
                    ' The method is flipped. After cases 12 and 13 it is already True, so this
                    ' pass goes back to contrast with Isodata; otherwise it tries Sauvola.
                    AplicarSauviolaCanon = True
                Else
                    AplicarSauviolaCanon = False
                End If

                If imageid3 <> 0 Then oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Resultado = ProcesarSegundoDatos_e_ICAO()

            End If

        Catch ex As Exception
            Resultado = New Resultado
            Resultado.Codigo = EResultado.ErrorOCR
            Resultado.Texto = ex.Message
        End Try

        ' Reached at the end of normal flow or after a caught exception. The ROI is state on the
        ' shared oGdPictureImaging, so it is cleared before returning.
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.ReleaseGdPictureImage(ImageBinarizadaPrimerPuntoCorte)
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        Return Resultado
    End Function


    ''' <summary>
    ''' The colour image is cloned so every later pass can start again from the untouched original.
    ''' This clone is binarized at contrast 10 with Isodata and used only for segmentation.
    ''' </summary>
    Private Function BinarizarImagenPrimerPuntoCorte() As Resultado
        '----------------------------------------------------------------'
        ' Binarizar la imagen a color                                    '
        ' entrada                                                        '
        ' salida imagen1bpp                                              '
        '----------------------------------------------------------------'


        'Se prepara el objeto Resultado 
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto


        'Comprueba que haya llegado una imagen por parámetro
        If IsNothing(ImageOriginalColor) OrElse ImageOriginalColor = Nothing Then
            ' An Integer handle is never Nothing, so comparing with Nothing tests for 0, which is
            ' treated here as no image.
            Resultado.Codigo = EResultado.ErrorImagen
            Resultado.Texto = "No ha pasado ninguna imagen del reverso de un eDNI, para ser leída por OCR en la función Obtener_Datos_eDni_CaraB"
            Return Resultado
        End If

        ' Cleared first so the filters below cover the whole clone and not a region left by a
        ' previous call.
        ModComponenteGdPicture.oGdPictureImaging.ResetROI()
        'Asigno la referencia al valor global
        ImageBinarizadaPrimerPuntoCorte = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)

        ' On failure the caller still releases ImageBinarizadaPrimerPuntoCorte.
        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        'Acomo contraste, paso a 1 bpp
        oGdPictureImaging.SetContrast(ImageBinarizadaPrimerPuntoCorte, 10)
        oGdPictureImaging.FxBlackNWhite(ImageBinarizadaPrimerPuntoCorte, 1) '1 es Isodata

        'Devuelvo el resultado
        Return Resultado
    End Function

    ''' <summary>
    ''' Same as BinarizarImagenPrimerPuntoCorte but at contrast 80.
    ''' </summary>
    Private Function BinarizarImagenPrimerPuntoCorte_DOS() As Resultado

        'Se prepara el objeto Resultado 
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Comprueba que haya llegado una imagen por parámetro
        If IsNothing(ImageOriginalColor) OrElse ImageOriginalColor = Nothing Then
            Resultado.Codigo = EResultado.ErrorImagen
            Resultado.Texto = "No ha pasado ninguna imagen del reverso de un eDNI, para ser leída por OCR en la función Obtener_Datos_eDni_CaraB"
            Return Resultado
        End If

        ModComponenteGdPicture.oGdPictureImaging.ResetROI()
        'Asigno la referencia al valor global
        ImageBinarizadaPrimerPuntoCorte = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)

        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        'Acomo contraste, paso a 1 bpp
        oGdPictureImaging.SetContrast(ImageBinarizadaPrimerPuntoCorte, 80)
        oGdPictureImaging.FxBlackNWhite(ImageBinarizadaPrimerPuntoCorte, 1) '1 es Isodata

        'Devuelvo el resultado
        Return Resultado

    End Function

    ''' <summary>
    ''' Binarizes both bands, reads everything, and sets intCorregirDocTipoCorrecion from the first
    ''' reading.
    ''' </summary>
    Private Function ProcesarPrimeroSegmentado() As Resultado
        '----------------------------------------------------------------'
        ' Procesar la imagen                                             '
        ' entrada imagen en blanco y negro                               '
        ' salida fecha de nacimiento                                     '
        '----------------------------------------------------------------'
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        'Recortar
        'Binarizar

        Resultado = BinarizarPrimeroSegmentado()
        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If


        Resultado = HacerOcrCompleto()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        'Proceso y decido
        Resultado = ValidarPrimeroSegmentado()
        'Ya no se vuelve a buscar la provincia erronea
        'Fin Datos

        Select Case Resultado.Codigo
            Case EResultado.Correcto
            Case EResultado.ErrorOCR
        End Select

        Return Resultado
    End Function

    ''' <summary>
    ''' Replaces imageid3 with a fresh clone. The data band above the split gets contrast 10 and the
    ''' ICAO band below it contrast 40, each deskewed separately.
    ''' </summary>
    Private Function BinarizarPrimeroSegmentado() As Resultado
        '----------------------------------------------------------------'
        ' Binarizar la imagen                                            '
        ' entrada Imagen Original                                        '
        ' salida Imagen Segmentada y Binarizada                          '
        '----------------------------------------------------------------'


        'Se prepara el objeto Resultado 
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto


        'Se binariza la imagen, separando el fondo del contenido
        imageid3 = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)

        'Se comprueba que no ha habido ningún problema GDI+
        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        '20181104
        ModComponenteGdPicture.oGdPictureImaging.ResetROI()
        ' The data band runs from row 0 down to the first segment's Top. Needs res from a previous
        ' segmentation.
        ModComponenteGdPicture.oGdPictureImaging.SetROI(0, 0, oGdPictureImaging.GetWidth(imageid3), res(0).Top)
        oGdPictureImaging.SetContrast(imageid3, 10)
        oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata
        oGdPictureImaging.AutoDeskew(imageid3)

        oGdPictureImaging.ResetROI()
        ' Height minus Top minus 1 keeps the band inside the image. For example, height 600 and
        ' Top 350 give rows 350 to 598.
        oGdPictureImaging.SetROI(0, res(0).Top, oGdPictureImaging.GetWidth(imageid3), oGdPictureImaging.GetHeight(imageid3) - res(0).Top - 1)

        oGdPictureImaging.SetContrast(imageid3, 40)
        oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata
        oGdPictureImaging.AutoDeskew(imageid3)
        '20181104

        oGdPictureImaging.ResetROI()

        'Devuelve el resultado
        Return Resultado
    End Function

    ''' <summary>
    ''' The Resultado reports parse errors only. The real output is intCorregirDocTipoCorrecion, set
    ''' by the first rule that matches.
    ''' </summary>
    Private Function ValidarPrimeroSegmentado() As Resultado
        '----------------------------------------------------------------'
        ' Publica el datos                                               '
        ' de este bitmap                                                 '
        ' entrada imagen con transformaciones aplicadas                  '
        ' salida trozo de elemento o error                               '
        '----------------------------------------------------------------'
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto
        ' Every path that matches no rule below leaves code 0, which means no correction.
        intCorregirDocTipoCorrecion = 0
        ' Bound to ResDocIdentidad, so this parse writes the first reading directly.
        Dim classDNI As New Class_eDNIObtenerDatos(ResDocIdentidad)
        ' Six or fewer lines, or lines out of the expected layout, mean nothing usable was parsed.
        ' Only then is the text tested for a full 180-degree turn.
        If arrOCR Is Nothing OrElse arrOCR.Length <= 6 OrElse ArrayOCRDesectructurado(arrOCR) Then
            If Not arrOCR Is Nothing AndAlso EstaVolteado180Grados(arrOCR) Then
                intCorregirDocTipoCorrecion = 11 'Está totalmente volteado, no coge nada
            Else
                intCorregirDocTipoCorrecion = 4 'El primer segmento está volteado no segmenta

                ' Fewer than three ICAO lines means code 6, a data reread at contrast 150.
                If Not arrOCR Is Nothing AndAlso classDNI.NumeroLineasIcao_DNI(arrOCR) < 3 Then
                    intCorregirDocTipoCorrecion = 6 'Pruebo a volver a segmentar con 150 de contraste ya que creo que no hay nada
                End If
            End If
        Else

            'Obtiene los valores
            Resultado = classDNI.ObtenerDatos_eDniB(arrOCR)

            If Resultado.Codigo <> EResultado.Correcto Then
                Return Resultado
            End If

            'Proceso de toma de decisiones
            Dim classDesicion As New ClassDNITomaDecisiones(ResDocIdentidad)
            Resultado = classDesicion.TomaDecisiones()

            'Siempre que tenga número y poco más, procesa a 200
            If arrOCR.Length >= 10 AndAlso ResDocIdentidad.LocalidadConfianza <= 50 AndAlso ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza <= 50 AndAlso ResDocIdentidad.DomicilioConfianza < 90 AndAlso ResDocIdentidad.NombrePadresConfianza < 90 Then
                'La 10 no tiene ICAO pero tiene 8 datos referentes
                intCorregirDocTipoCorrecion = 12
            ElseIf ResDocIdentidad.LocalidadConfianza = 0 AndAlso ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaConfianza < 95 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
                'Esto es un ICAO y poco más
                intCorregirDocTipoCorrecion = 6
                ' Early returns skip the ICAO adjustment at the end, so codes 6, 9, 3 and 7 stay
                ' as set.
                Return Resultado
            ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 9 AndAlso ResDocIdentidad.Localidad.Contains("/") Then
                'OJO hay muchos barra que no es
                '# P0 645313 Ver que si hay en el lugar de nacimiento guión y en la localidad barra
                intCorregirDocTipoCorrecion = 9
                Return Resultado
            ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 9 AndAlso ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza <= 50 Then
                'No me debe dar una confianza alta en los 8 datos
                intCorregirDocTipoCorrecion = 9
                Return Resultado
            ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso arrOCR.Length = 13 Then
                'Datos seguidos de ICAO
                intCorregirDocTipoCorrecion = 3
                Return Resultado
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.Localidad) AndAlso arrOCR.Length = 7 Then
                'Volteado o casos raros
                intCorregirDocTipoCorrecion = 7
                Return Resultado
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.Provincia) OrElse
                String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse
                String.IsNullOrEmpty(ResDocIdentidad.Localidad) Then
                'Viene vacia la provincia o el lugar de nacimiento
                intCorregirDocTipoCorrecion = 2
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.Domicilio) OrElse
            String.IsNullOrEmpty(ResDocIdentidad.NombrePadres) Then
                intCorregirDocTipoCorrecion = 2
            ElseIf ResDocIdentidad.Domicilio.Contains(Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32)) OrElse
            ResDocIdentidad.Domicilio.Contains("/") AndAlso ResDocIdentidad.NombrePadres.Contains("/") Then
                'Corrijo padres por Error Inconsistencia Domicilio/Padres
                intCorregirDocTipoCorrecion = 2
            ElseIf ResDocIdentidad.LocalidadConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.Localidad.Replace(Chr(13) & Chr(10), " ")) Then
                intCorregirDocTipoCorrecion = 2
            ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.Localidad.Contains("H") Then
                intCorregirDocTipoCorrecion = 2
            ElseIf ResDocIdentidad.ProvinciaConfianza < 95 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
                'ProvinciaConfianza 50 y ProvinciaNacimientoConfianza 90
                'Son casos que proceso a huevo
                intCorregirDocTipoCorrecion = 6
                ' Both provinces under 95 gives code 6. Because this rule comes earlier, the
                ' single-province rule two branches down only sees cases where one of them is at
                ' 95 or more.
                Return Resultado
            ElseIf ResDocIdentidad.ProvinciaConfianza <= 50 AndAlso ResDocIdentidad.ProvinciaNacimientoConfianza = 100 Then
                'Por eDNI_CaraB_50p
                intCorregirDocTipoCorrecion = 7
                Return Resultado
            ElseIf ResDocIdentidad.ProvinciaConfianza < 95 OrElse ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
                intCorregirDocTipoCorrecion = 2
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) AndAlso arrOCR.Length = 8 Then
                'Localidad ya ha pasado de 90 www lekukoa ez da kalea paso a nacimiento
                intCorregirDocTipoCorrecion = 9
                Return Resultado
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) Then
                intCorregirDocTipoCorrecion = 2
            ElseIf ResDocIdentidad.LugarNacimientoConfianza <= 50 AndAlso EsCadenaBasuraConocidaLocalidad(ResDocIdentidad.LugarNacimiento) Then
                intCorregirDocTipoCorrecion = 6
            ElseIf ResDocIdentidad.LugarNacimientoConfianza < 100 AndAlso Not EsCadenaSoloLetrasNombresValidos(ResDocIdentidad.LugarNacimiento) Then
                intCorregirDocTipoCorrecion = 2
            ElseIf ResDocIdentidad.LocalidadConfianza = 50 AndAlso ResDocIdentidad.DomicilioConfianza <= 25 Then
                intCorregirDocTipoCorrecion = 2
            End If

            'Si encontramos ICAO, solo
            If classDNI.NumeroLineasIcao_DNI(arrOCR) > 3 Then
                ' Adding 1 asks for an extra ICAO pass. 0 becomes 1 (ICAO only), 2 becomes 3 (data
                ' and ICAO) and 12 becomes 13 (Sauvola data and ICAO). Branches that returned
                ' early above never reach this step.
                intCorregirDocTipoCorrecion += 1
            ElseIf ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
                ' Weak number, no birthplace and more than eight lines gives code 5, a whole-image
                ' reread.
                If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) AndAlso arrOCR.Length > 8 Then
                    'A Voltear el contraste si hay trozos pero no se segmenta bien, no he probado nunca al reves, parece que funciona
                    intCorregirDocTipoCorrecion = 5
                ElseIf intCorregirDocTipoCorrecion = 2 AndAlso ResDocIdentidad.LocalidadConfianza < 100 AndAlso ResDocIdentidad.LocalidadConfianza > 0 AndAlso ResDocIdentidad.LugarNacimientoConfianza < 100 Then
                    'Si solo hay 3 datos de los cuatro, busco cuatro datos mejor
                    intCorregirDocTipoCorrecion = 8
                Else
                    ' Code 2 with locality and birthplace both partly read becomes 8, ICAO at 160
                    ' then data. Any other code gains 1 here.
                    intCorregirDocTipoCorrecion += 1
                End If
            Else
                ' From here the number confidence is at least 90 and there are at most three ICAO
                ' lines.
                If intCorregirDocTipoCorrecion = 2 Then
                    'Hay veces que solo coge 3 datos pero es ICAO largo
                    If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse ResDocIdentidad.FechaCaducidadConfianza < 90 Then
                        intCorregirDocTipoCorrecion = 8
                        ' Jumping to Fin2 keeps code 8; the later rules would otherwise change it.
                        GoTo Fin2
                    End If
                End If

                ' Birthplace at 50 with a weak or missing date gives code 9, the unsegmented
                ' double reading.
                If ResDocIdentidad.LugarNacimientoConfianza = 50 Then
                    'OJO PERDIA EL LUGAR SI el nombre tiene guion
                    If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse
                        ResDocIdentidad.FechaCaducidadConfianza < 75 OrElse
                        String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse
                        ResDocIdentidad.FechaNacimientoConfianza <= 75 Then
                        'Me quedo sin un apellido o me queda un dos asociados a la fecha de caducidad
                        intCorregirDocTipoCorrecion = 9
                        GoTo Fin2
                    End If
                End If

                ' Any remaining weak or missing date gives code 8.
                If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse
                        ResDocIdentidad.FechaCaducidadConfianza < 90 OrElse
                        String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse
                        ResDocIdentidad.FechaNacimientoConfianza < 90 Then
                    intCorregirDocTipoCorrecion = 8
                Else
                    If (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) OrElse
                        ResDocIdentidad.NombreApellidoPrimeroConfianza <= 50) AndAlso
                    (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) OrElse
                    ResDocIdentidad.NombreApellidoSegundoConfianza <= 50) Then
                        ' Both surnames weak adds an ICAO pass.
                        intCorregirDocTipoCorrecion += 1
                        GoTo Fin2
                    End If
                    ' A weak support number adds an ICAO pass only when the global flag asks for
                    ' support confidence.
                    If ResDocIdentidad.NumeroSoporteConfianza < 50 AndAlso glObtenerNumeroSoporteconConfianza Then
                        intCorregirDocTipoCorrecion += 1
                    End If
                End If
            End If
        End If
Fin2:
        'fin del Else
        'Me guardo si tengo que hacer alguna corrección o no
        Return Resultado
    End Function
    ''' <summary>
    ''' Full reading of imageid3 with the general font sizes. It replaces arrOCR, and lines are
    ''' split on CR only.
    ''' </summary>
    Private Function HacerOcrCompleto() As Resultado
        '----------------------------------------------------------------'
        ' Publica el datos                                               '
        ' de este bitmap                                                 '
        ' entrada imagen con transformaciones aplicadas                  '
        ' salida trozo de elemento o error                               '
        '----------------------------------------------------------------'
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        ReDim arrOCR(0)
        Dim inicio As String = String.Empty
        ' This allowed set includes the ICAO filler '<', digits and Í, '(' and ')' for the data
        ' fields.
        Resultado = ModOCR.OCRDoc(imageid3, inicio, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿Í()", 0, 0)
        arrOCR = inicio.Split(Chr(13))
        'Limpio el array para que solo tenga L/TD1 o letras

        'Verifico salida, convierto a array
        arrOCR = LimpiarArrayOCR_eDniB(arrOCR)
        DebugPrintOCR("OCR Completo")
        Return Resultado
    End Function

    ''' <summary>
    ''' Same font sizes as the full reading, but without Í and the brackets, so only ICAO-style text
    ''' is accepted.
    ''' </summary>
    Private Function HacerOcrSoloICAO() As Resultado
        '----------------------------------------------------------------'
        ' Publica el datos                                               '
        ' de este bitmap                                                 '
        ' entrada imagen con transformaciones aplicadas                  '
        ' salida trozo de elemento o error                               '
        '----------------------------------------------------------------'
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        Dim inicio As String = String.Empty
        Resultado = ModOCR.OCRDoc(imageid3, inicio, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", 0, 0)
        arrOCR = inicio.Split(Chr(13))
        'Limpio el array para que solo tenga L/TD1 o letras
        arrOCR = LimpiarArrayOCR_eDniB(arrOCR)
        DebugPrintOCR("OCR ICAO")
        Return Resultado
    End Function

    ''' <summary>
    ''' Uses the data-only font sizes.
    ''' </summary>
    Private Function HacerOcrSoloDatos() As Resultado
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        Dim inicio As String = String.Empty
        Resultado = ModOCR.OCRDoc(imageid3, inicio, 2, intMinAnchoFuenteOCR_SoloDatos, intMaxAltoFuenteOCR_SoloDatos, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿Í()", 0, 0)

        ' A blank reading leaves arrOCR as it was.
        If Not String.IsNullOrEmpty(inicio.Trim) Then
            Dim tmparr As String()
            tmparr = inicio.Split(Chr(13))
            tmparr = LimpiarArrayOCR_eDniB(tmparr)
            ' Combines the new lines with arrOCR from the earlier pass instead of replacing it.
            arrOCR = AnnadirArrayOCRLineasICAO_DniB(arrOCR, tmparr)
            DebugPrintOCR("OCR DATOS")
        End If

        Return Resultado
    End Function

    Private Function HacerOcrSoloDatosConGuion() As Resultado
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        ' The minimum width drops to 3 and '-' joins the allowed set, so a hyphen in the
        ' birthplace is kept. arrOCR is replaced, not merged.
        Dim inicio As String = String.Empty
        '08112014 A ver si ya no hay más errores
        Resultado = ModOCR.OCRDoc(imageid3, inicio, 2, 3, intMaxAltoFuenteOCR_SoloDatos, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿Í()-", 0, 0)

        'Limpio el array para que solo tenga L/TD1 o letras
        arrOCR = inicio.Split(Chr(13))

        arrOCR = LimpiarArrayOCR_eDniB(arrOCR)
        DebugPrintOCR("OCR LUGAR DE NACIMIENTO")
        Return Resultado

    End Function

    ''' <summary>
    ''' Reads only the ICAO area into a fresh SegundoDocIdentidad. It decides that record's document
    ''' number, then merges the ICAO fields.
    ''' </summary>
    Private Function ProcesarSegundoICAO() As Resultado
        '----------------------------------------------------------------'
        ' Publica el datos                                               '
        ' de este bitmap                                                 '
        ' entrada imagen con transformaciones aplicadas                  '
        ' salida trozo de elemento o error                               '
        '----------------------------------------------------------------'

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Binarizo, a lo bruto
        Resultado = BinarizarSegundoICAO()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        Resultado = HacerOcrSoloICAO()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        ' A new record per pass keeps values from earlier passes out of the comparisons.
        SegundoDocIdentidad = New ntnDocumentoIdentidad

        'Vasco 30
        If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30 Then
            SegundoDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30
        End If

        'Obtiene los valores
        Dim classDNI As New Class_eDNIObtenerDatos(SegundoDocIdentidad)
        Resultado = classDNI.ObtenerDatos_eDniB_ICAO(arrOCR)

        Dim classDesicion As New ClassDNITomaDecisiones(SegundoDocIdentidad)
        classDesicion.DecidirEntreNumerosDNI()
        classDesicion.AsignarNumeroSoporteConfianza()

        DecidirMejoresCamposICAO()

        'Devuelve el resultado
        Return Resultado
    End Function

    Private Function BinarizarSegundoICAO() As Resultado
        '----------------------------------------------------------------'
        ' Binarizar la imagen                                            '
        ' entrada Imagen Original                                        '
        ' salida Imagen Segmentada y Binarizada                          '
        '----------------------------------------------------------------'


        'Se prepara el objeto Resultado 
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto


        'Se binariza la imagen, separando el fondo del contenido
        imageid3 = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)

        'Se comprueba que no ha habido ningún problema GDI+
        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        oGdPictureImaging.ResetROI()
        ' The region is the first segment's rectangle. It stays set on return.
        oGdPictureImaging.SetROI(res(0).Left, res(0).Top, res(0).Width, res(0).Height)

        ' TerceroIcaoOscuro picks contrast 160; otherwise 10 is used.
        If TerceroIcaoOscuro Then
            oGdPictureImaging.SetContrast(imageid3, 160)
        Else
            oGdPictureImaging.SetContrast(imageid3, 10)
        End If

        oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata
        oGdPictureImaging.AutoDeskew(imageid3)
        'Devuelve el resultado
        Return Resultado
    End Function

    ''' <summary>
    ''' Reads the data band only, then merges the data fields.
    ''' </summary>
    Private Function ProcesarSegundoDatos() As Resultado
        '----------------------------------------------------------------'
        ' Publica el datos                                               '
        ' de este bitmap                                                 '
        ' entrada imagen con transformaciones aplicadas                  '
        ' salida trozo de elemento o error                               '
        '----------------------------------------------------------------'

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Binarizo, a lo bruto
        Resultado = BinarizarSegundoDatos()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        Resultado = HacerOcrSoloDatos()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        SegundoDocIdentidad = New ntnDocumentoIdentidad

        'Vasco 30
        If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30 Then
            SegundoDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30
        End If

        'Obtiene los valores
        Dim classDNI As New Class_eDNIObtenerDatos(SegundoDocIdentidad)
        Resultado = classDNI.ObtenerDatos_eDniB(arrOCR)


        DecidirMejoresCamposDatos()

        'Devuelve el resultado
        Return Resultado
    End Function

    Private Function BinarizarSegundoDatos() As Resultado
        '----------------------------------------------------------------'
        ' Binarizar la imagen                                            '
        ' entrada Imagen Original                                        '
        ' salida Imagen Segmentada y Binarizada                          '
        '----------------------------------------------------------------'

        'Se prepara el objeto Resultado 
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Se binariza la imagen, separando el fondo del contenido
        imageid3 = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)

        'Se comprueba que no ha habido ningún problema GDI+
        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        oGdPictureImaging.ResetROI()
        ' Data band above the split only. The region stays set on return.
        oGdPictureImaging.SetROI(0, 0, oGdPictureImaging.GetWidth(imageid3), res(0).Top)

        'Acomo contraste, paso a 1 bpp
        If AplicarSauviolaCanon Then
            oGdPictureImaging.ConvertTo1BppSauvola(imageid3, 1.0F)
        Else
            oGdPictureImaging.SetContrast(imageid3, 40)
            oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata
        End If

        oGdPictureImaging.AutoDeskew(imageid3)

        'Devuelve el resultado
        Return Resultado
    End Function

    ''' <summary>
    ''' Reads everything and merges the data fields. It then decides the number on the second record
    ''' before merging the ICAO fields, since that merge compares number confidences.
    ''' </summary>
    Private Function ProcesarSegundoDatos_e_ICAO() As Resultado
        '----------------------------------------------------------------'
        ' Publica el datos                                               '
        ' de este bitmap                                                 '
        ' entrada imagen con transformaciones aplicadas                  '
        ' salida trozo de elemento o error                               '
        '----------------------------------------------------------------'

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Binarizo, a lo bruto
        Resultado = BinarizarSegundoDatos_eICAO()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        Resultado = HacerOcrCompleto()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        SegundoDocIdentidad = New ntnDocumentoIdentidad

        'Obtiene los valores
        Dim classDNI As New Class_eDNIObtenerDatos(SegundoDocIdentidad)
        Resultado = classDNI.ObtenerDatos_eDniB(arrOCR)

        Dim classDesicion As New ClassDNITomaDecisiones(SegundoDocIdentidad)

        DecidirMejoresCamposDatos()

        'Toda las toma de decisiones
        classDesicion.DecidirEntreNumerosDNI()
        classDesicion.AsignarNumeroSoporteConfianza()

        DecidirMejoresCamposICAO()

        'Devuelve el resultado
        Return Resultado
    End Function

    Private Function BinarizarSegundoDatos_eICAO() As Resultado
        '----------------------------------------------------------------'
        ' Binarizar la imagen                                            '
        ' entrada Imagen Original                                        '
        ' salida Imagen Segmentada y Binarizada                          '
        '----------------------------------------------------------------'

        'Se prepara el objeto Resultado 
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Se binariza la imagen, separando el fondo del contenido
        imageid3 = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)

        'Se comprueba que no ha habido ningún problema GDI+
        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        ModComponenteGdPicture.oGdPictureImaging.ResetROI()

        ' The Sauvola path covers the whole image in one step. The default path treats the data
        ' band at contrast 40 and the ICAO band at 160.
        If AplicarSauviolaCanon Then
            oGdPictureImaging.ConvertTo1BppSauvola(imageid3, 1.0F)
            oGdPictureImaging.AutoDeskew(imageid3)
        Else
            'por defecto.
            oGdPictureImaging.SetROI(0, 0, oGdPictureImaging.GetWidth(imageid3), res(0).Top)
            oGdPictureImaging.SetContrast(imageid3, 40)
            oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata
            oGdPictureImaging.AutoDeskew(imageid3)

            oGdPictureImaging.ResetROI()
            oGdPictureImaging.SetROI(0, res(0).Top, oGdPictureImaging.GetWidth(imageid3), oGdPictureImaging.GetHeight(imageid3) - res(0).Top - 1)
            oGdPictureImaging.SetContrast(imageid3, 160)
            oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata
            oGdPictureImaging.AutoDeskew(imageid3)

            ModComponenteGdPicture.oGdPictureImaging.ResetROI()
        End If

        'Devuelve el resultado
        Return Resultado
    End Function

    ''' <summary>
    ''' Third pass over the whole image. Only birthplace, birth province and the ICAO fields are
    ''' merged from it.
    ''' </summary>
    Private Function ProcesarTerceroNulos_e_ICAO() As Resultado
        '----------------------------------------------------------------'
        ' Publica el datos                                               '
        ' de este bitmap                                                 '
        ' entrada imagen con transformaciones aplicadas                  '
        ' salida trozo de elemento o error                               '
        '----------------------------------------------------------------'

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Binarizo, a lo bruto
        Resultado = BinarizarTerceroNulos_e_ICAO()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        Resultado = HacerOcrCompleto()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        SegundoDocIdentidad = New ntnDocumentoIdentidad

        'Vasco 30
        If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30 Then
            SegundoDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30
        End If

        'Obtiene los valores
        Dim classDNI As New Class_eDNIObtenerDatos(SegundoDocIdentidad)
        Resultado = classDNI.ObtenerDatos_eDniB_Pasada2(arrOCR)

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        Dim classDesicion As New ClassDNITomaDecisiones(SegundoDocIdentidad)

        'Lugar de nacimiento
        'Pruebo antes de nada con si es provincia de nacimiento
        If ResDocIdentidad.LugarNacimientoConfianza < 95 Then
            classDesicion.AsignarLugarNacimientoConfianza()

            ' Ties go to the second reading. The new value must also be letters only unless the
            ' first was empty.
            If SegundoDocIdentidad.LugarNacimientoConfianza >= ResDocIdentidad.LugarNacimientoConfianza Then
                If ResDocIdentidad.LugarNacimiento <> SegundoDocIdentidad.LugarNacimiento Then
                    If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) OrElse
                            (Not String.IsNullOrEmpty(SegundoDocIdentidad.LugarNacimiento) AndAlso
                            EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.LugarNacimiento)) Then
                        ResDocIdentidad.LugarNacimiento = SegundoDocIdentidad.LugarNacimiento
                        ResDocIdentidad.LugarNacimientoConfianza = SegundoDocIdentidad.LugarNacimientoConfianza


                        ' Birth province is reconsidered only after the birthplace itself was
                        ' replaced.
                        If ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
                            classDesicion.AsignarProvNacimientoConfianza()

                            If ResDocIdentidad.ProvinciaNacimientoConfianza < 95 AndAlso
                                ResDocIdentidad.ProvinciaNacimiento <> SegundoDocIdentidad.ProvinciaNacimiento Then

                                If String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse
                                        (Not String.IsNullOrEmpty(SegundoDocIdentidad.ProvinciaNacimiento) AndAlso
                                        EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.ProvinciaNacimiento)) Then

                                    ResDocIdentidad.ProvinciaNacimiento = SegundoDocIdentidad.ProvinciaNacimiento
                                    ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza

                                    classDesicion.AsignarNacidoExtranjero()
                                    ResDocIdentidad.ProvinciaNacimientoEsUnPais = SegundoDocIdentidad.ProvinciaNacimientoEsUnPais
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        'Toda las toma de decisiones
        classDesicion.DecidirEntreNumerosDNI()
        classDesicion.AsignarNumeroSoporteConfianza()

        DecidirMejoresCamposICAO()

        'Devuelve el resultado
        Return Resultado

    End Function

    Private Function BinarizarTerceroNulos_e_ICAO() As Resultado
        '----------------------------------------------------------------'
        ' Binarizar la imagen                                            '
        ' entrada Imagen Original                                        '
        ' salida Imagen Segmentada y Binarizada                          '
        '----------------------------------------------------------------'

        'Se prepara el objeto Resultado 
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto


        'Se binariza la imagen, separando el fondo del contenido
        imageid3 = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)

        'Se comprueba que no ha habido ningún problema GDI+
        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        oGdPictureImaging.ResetROI()

        ' Code 6 forces contrast 200, ahead of TerceroIcaoOscuro.
        If intCorregirDocTipoCorrecion = 6 Then
            oGdPictureImaging.SetContrast(imageid3, 200)
        ElseIf TerceroIcaoOscuro Then
            oGdPictureImaging.SetContrast(imageid3, 160)
        Else
            oGdPictureImaging.SetContrast(imageid3, 10)
        End If

        oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata
        oGdPictureImaging.AutoDeskew(imageid3)

        'Devuelve el resultado
        Return Resultado

    End Function

    ''' <summary>
    ''' Reads the data band at contrast 150 and merges the data fields.
    ''' </summary>
    Private Function ProcesarSegundoDatos_150() As Resultado
        '----------------------------------------------------------------'
        ' Publica el datos                                               '
        ' de este bitmap                                                 '
        ' entrada imagen con transformaciones aplicadas                  '
        ' salida trozo de elemento o error                               '
        '----------------------------------------------------------------'

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Binarizo, a lo bruto y en base al resultado del OCR de antes
        Resultado = BinarizarSegundoDatos150()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        Resultado = HacerOcrSoloDatos()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        SegundoDocIdentidad = New ntnDocumentoIdentidad

        'Vasco 30
        If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30 Then
            SegundoDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30
        End If

        'Obtiene los valores
        Dim classDNI As New Class_eDNIObtenerDatos(SegundoDocIdentidad)
        Resultado = classDNI.ObtenerDatos_eDniB(arrOCR)

        DecidirMejoresCamposDatos()

        'Devuelve el resultado
        Return Resultado
    End Function

    Private Function BinarizarSegundoDatos150() As Resultado
        '----------------------------------------------------------------'
        ' Binarizar la imagen                                            '
        ' entrada Imagen Original                                        '
        ' salida Imagen Segmentada y Binarizada                          '
        '----------------------------------------------------------------'

        'Se prepara el objeto Resultado 
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Se binariza la imagen, separando el fondo del contenido
        imageid3 = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)

        'Se comprueba que no ha habido ningún problema GDI+
        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        oGdPictureImaging.ResetROI()
        oGdPictureImaging.SetROI(0, 0, oGdPictureImaging.GetWidth(imageid3), res(0).Top)

        'Acomo contraste, paso a 1 bpp
        oGdPictureImaging.SetContrast(imageid3, 150)
        oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata
        oGdPictureImaging.AutoDeskew(imageid3)
        'Devuelve el resultado
        Return Resultado
    End Function

    ''' <summary>
    ''' Rereads a thin strip at the top of the second segment to catch birthplaces with a hyphen.
    ''' </summary>
    Private Function ProcesarLugarNacimiento() As Resultado
        '----------------------------------------------------------------'
        ' Publica el datos                                               '
        ' de este bitmap                                                 '
        ' entrada imagen con transformaciones aplicadas                  '
        ' salida trozo de elemento o error                               '
        '----------------------------------------------------------------'

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Binarizo, a lo bruto
        Resultado = BinarizarLugarNacimiento()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        Resultado = HacerOcrSoloDatosConGuion()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        If Not IsNothing(arrOCR) Then


            SegundoDocIdentidad = New ntnDocumentoIdentidad

            'Vasco 30
            If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30 Then
                SegundoDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30
            End If

            'Obtiene los valores
            Dim classDNI As New Class_eDNIObtenerDatos(SegundoDocIdentidad)
            Resultado = classDNI.ObtenerDatos_eDniB_LugarNacimiento(arrOCR)

            If Resultado.Codigo <> EResultado.Correcto Then
                Return Resultado
            End If

            Dim classDesicion As New ClassDNITomaDecisiones(SegundoDocIdentidad)
            classDesicion.AsignarLugarNacimientoConfianza()

            ' A second reading containing '-' with any confidence above 0 wins outright. Otherwise
            ' it needs equal or higher confidence, a different value, and letters only unless the
            ' first was empty.
            If (SegundoDocIdentidad.LugarNacimiento.Contains("-") AndAlso SegundoDocIdentidad.LugarNacimientoConfianza > 0) OrElse
                (SegundoDocIdentidad.LugarNacimientoConfianza >= ResDocIdentidad.LugarNacimientoConfianza AndAlso
                ResDocIdentidad.LugarNacimiento <> SegundoDocIdentidad.LugarNacimiento AndAlso
                (String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) OrElse
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.LugarNacimiento) AndAlso
                EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.LugarNacimiento)))) Then
                ResDocIdentidad.LugarNacimiento = SegundoDocIdentidad.LugarNacimiento
                ResDocIdentidad.LugarNacimientoConfianza = SegundoDocIdentidad.LugarNacimientoConfianza


                ' Scores the second record's birth province, which is then compared against the
                ' first reading's.
                classDesicion.AsignarProvNacimientoConfianza()

                If ResDocIdentidad.ProvinciaNacimientoConfianza < 95 AndAlso
                    ResDocIdentidad.ProvinciaNacimiento <> SegundoDocIdentidad.ProvinciaNacimiento Then

                    If String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse
                            (Not String.IsNullOrEmpty(SegundoDocIdentidad.ProvinciaNacimiento) AndAlso
                            EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.ProvinciaNacimiento)) Then

                        ResDocIdentidad.ProvinciaNacimiento = SegundoDocIdentidad.ProvinciaNacimiento
                        ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza

                        classDesicion.AsignarNacidoExtranjero()
                        ResDocIdentidad.ProvinciaNacimientoEsUnPais = SegundoDocIdentidad.ProvinciaNacimientoEsUnPais
                    End If
                End If
            End If

        End If

        'Devuelve el resultado
        Return Resultado
    End Function

    Private Function BinarizarLugarNacimiento() As Resultado
        '----------------------------------------------------------------'
        ' Binarizar la imagen                                            '
        ' entrada Imagen Original                                        '
        ' salida Imagen Segmentada y Binarizada                          '
        '----------------------------------------------------------------'

        'Se prepara el objeto Resultado 
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Se binariza la imagen, separando el fondo del contenido
        imageid3 = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)

        'Se comprueba que no ha habido ningún problema GDI+
        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        oGdPictureImaging.ResetROI()
        ' The strip is the second segment's width and its height divided by 5.5, truncated; height
        ' 330 gives 60 rows. res must hold at least two segments.
        oGdPictureImaging.SetROI(0, res(1).Top, res(1).Width, CInt(Int(res(1).Height / 5.5)))
        'Para que reconozca los guiones

        If intCorregirDocTipoCorrecion = 1 Then
            'NADA
        ElseIf intCorregirDocTipoCorrecion = 2 Then
            oGdPictureImaging.SetContrast(imageid3, 40)
        ElseIf intCorregirDocTipoCorrecion = 9 Then
            oGdPictureImaging.SetContrast(imageid3, 150)
        Else
            oGdPictureImaging.SetContrast(imageid3, 60)
        End If

        oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata
        oGdPictureImaging.AutoDeskew(imageid3)
        'Devuelve el resultado
        Return Resultado
    End Function

    ''' <summary>
    ''' Data band binarized with Isodata and no contrast change; ICAO band at contrast 160.
    ''' </summary>
    Private Function ProcesarDatosOscuro_ICAOClaro() As Resultado
        '----------------------------------------------------------------'
        ' Caso 1056 Datos muy oscuros y el ICAO muy claro...             '
        '----------------------------------------------------------------'

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Binarizo, a lo bruto
        Resultado = BinarizarDatosOscuro_ICAOClaro()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        Resultado = HacerOcrCompleto()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        SegundoDocIdentidad = New ntnDocumentoIdentidad

        'Vasco 30
        If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30 Then
            SegundoDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30
        End If

        'Obtiene los valores
        Dim classDNI As New Class_eDNIObtenerDatos(SegundoDocIdentidad)
        Resultado = classDNI.ObtenerDatos_eDniB(arrOCR)

        DecidirMejoresCamposDatos()

        Dim classDesicion As New ClassDNITomaDecisiones(SegundoDocIdentidad)

        'Toda las toma de decisiones
        classDesicion.DecidirEntreNumerosDNI()
        classDesicion.AsignarNumeroSoporteConfianza()

        DecidirMejoresCamposICAO()

        'Devuelve el resultado
        Return Resultado
    End Function

    Private Function BinarizarDatosOscuro_ICAOClaro() As Resultado
        '----------------------------------------------------------------'
        ' Binarizar la imagen                                            '
        ' entrada Imagen Original                                        '
        ' salida Imagen Segmentada y Binarizada                          '
        '----------------------------------------------------------------'


        'Se prepara el objeto Resultado 
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto


        'Se binariza la imagen, separando el fondo del contenido
        imageid3 = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)

        'Se comprueba que no ha habido ningún problema GDI+
        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        ' 20160610                                                    
        ' Los datos separados del background
        ' Se binariza la imagen, separando el fondo del contenido
        ModComponenteGdPicture.oGdPictureImaging.ResetROI()
        ModComponenteGdPicture.oGdPictureImaging.SetROI(0, 0, oGdPictureImaging.GetWidth(imageid3), res(0).Top)
        ' No SetContrast here, so the data band keeps its original contrast.
        oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata
        oGdPictureImaging.AutoDeskew(imageid3)

        ' y ahora el icao separando el fondo del contenido
        ModComponenteGdPicture.oGdPictureImaging.ResetROI()
        oGdPictureImaging.SetROI(0, res(0).Top, oGdPictureImaging.GetWidth(imageid3), oGdPictureImaging.GetHeight(imageid3) - res(0).Top - 1)
        oGdPictureImaging.SetContrast(imageid3, 160)
        oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata
        oGdPictureImaging.AutoDeskew(imageid3)
        ' 20160610 -fin 
        ModComponenteGdPicture.oGdPictureImaging.ResetROI()
        'Devuelve el resultado
        Return Resultado
    End Function


    ''' <summary>
    ''' For each data field the kept value is also copied into SegundoDocIdentidad, so both records
    ''' agree afterwards. Confidences are computed on the second record only when its value differs.
    ''' </summary>
    Private Sub DecidirMejoresCamposDatos()
        Dim classDesicion As New ClassDNITomaDecisiones(SegundoDocIdentidad)
        'Lugar de nacimiento

        If ResDocIdentidad.LugarNacimiento <> SegundoDocIdentidad.LugarNacimiento Then
            If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) OrElse Not String.IsNullOrEmpty(SegundoDocIdentidad.LugarNacimiento) Then
                classDesicion.AsignarLugarNacimientoConfianza()

                ' Ties go to the second reading. As an exception, a first reading at 50 loses to a
                ' second at 45.
                If ResDocIdentidad.LugarNacimientoConfianza <= SegundoDocIdentidad.LugarNacimientoConfianza OrElse
                        (ResDocIdentidad.LugarNacimientoConfianza = 50 AndAlso SegundoDocIdentidad.LugarNacimientoConfianza = 45) Then
                    If EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.LugarNacimiento) Then
                        ' A second birthplace that is a province key with confidence under 90 is
                        ' rejected, and the first value is kept.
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
        Else
            SegundoDocIdentidad.LugarNacimiento = ResDocIdentidad.LugarNacimiento
            SegundoDocIdentidad.LugarNacimientoConfianza = ResDocIdentidad.LugarNacimientoConfianza
        End If

        ' Locality at 95 or more is never replaced.
        If ResDocIdentidad.LocalidadConfianza < 95 Then
            If String.IsNullOrEmpty(ResDocIdentidad.Localidad) OrElse
                    (Not String.IsNullOrEmpty(SegundoDocIdentidad.Localidad) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.Localidad)) Then
                If ResDocIdentidad.Localidad <> SegundoDocIdentidad.Localidad Then
                    classDesicion.AsignarLocalidadConfianza()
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

        If ResDocIdentidad.ProvinciaConfianza < 95 Then
            If String.IsNullOrEmpty(ResDocIdentidad.Provincia) OrElse
                    (Not String.IsNullOrEmpty(SegundoDocIdentidad.Provincia) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.Provincia)) Then
                If ResDocIdentidad.Provincia <> SegundoDocIdentidad.Provincia Then
                    classDesicion.AsignarProvinciaConfianza()
                    If ResDocIdentidad.ProvinciaConfianza <= SegundoDocIdentidad.ProvinciaConfianza Then
                        ResDocIdentidad.Provincia = SegundoDocIdentidad.Provincia
                        ResDocIdentidad.ProvinciaConfianza = SegundoDocIdentidad.ProvinciaConfianza
                    End If
                End If
            End If
        End If

        If ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            ' Unlike the other fields, birth province needs no letters-only check here.
            If String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse
                    (Not String.IsNullOrEmpty(SegundoDocIdentidad.ProvinciaNacimiento)) Then
                If ResDocIdentidad.ProvinciaNacimiento <> SegundoDocIdentidad.ProvinciaNacimiento Then
                    classDesicion.AsignarProvNacimientoConfianza()
                    If ResDocIdentidad.ProvinciaNacimientoConfianza <= SegundoDocIdentidad.ProvinciaNacimientoConfianza Then
                        ResDocIdentidad.ProvinciaNacimiento = SegundoDocIdentidad.ProvinciaNacimiento
                        ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza

                        classDesicion.AsignarNacidoExtranjero()
                        ResDocIdentidad.ProvinciaNacimientoEsUnPais = SegundoDocIdentidad.ProvinciaNacimientoEsUnPais
                    End If
                End If
            End If
        End If

        'Domicilio No le bajes  la confianza a name OJO si se queda sin nombre
        If String.IsNullOrEmpty(ResDocIdentidad.Domicilio) OrElse
                (ResDocIdentidad.Domicilio <> SegundoDocIdentidad.Domicilio AndAlso
                Not String.IsNullOrEmpty(SegundoDocIdentidad.Domicilio) AndAlso
                Not EsCadenaSoloLetrasConSeparadorPadres(SegundoDocIdentidad.Domicilio)) Then
            classDesicion.AsignarDomicilioConfianza()
            ' A short address loses to a longer one whatever the scores. For example, 4 characters
            ' against 6 switches. An address that matches the parents' pattern is never taken.
            If ResDocIdentidad.DomicilioConfianza <= SegundoDocIdentidad.DomicilioConfianza OrElse
                (ResDocIdentidad.Domicilio.Length < 5 AndAlso SegundoDocIdentidad.Domicilio.Length > 5) Then
                'Puede que una lectura se quede sin calle y perdería la W de la calle
                ResDocIdentidad.Domicilio = SegundoDocIdentidad.Domicilio
                ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza
            End If
        End If


        If ResDocIdentidad.NombrePadresConfianza < 100 Then
            ' A second parents' value that is already contained in the first is not taken, so a
            ' fragment cannot replace the full names.
            If (String.IsNullOrEmpty(ResDocIdentidad.NombrePadres)) OrElse
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePadres) AndAlso
                Not ResDocIdentidad.NombrePadres.Contains(SegundoDocIdentidad.NombrePadres) AndAlso
                EsCadenaSoloLetrasConSeparadorPadres(SegundoDocIdentidad.NombrePadres)) Then
                If ResDocIdentidad.NombrePadres <> SegundoDocIdentidad.NombrePadres Then
                    classDesicion.AsignarNombresPadresConfianza()
                    If ResDocIdentidad.NombrePadresConfianza <= SegundoDocIdentidad.NombrePadresConfianza Then
                        ResDocIdentidad.NombrePadres = SegundoDocIdentidad.NombrePadres
                        ResDocIdentidad.NombrePadresConfianza = SegundoDocIdentidad.NombrePadresConfianza
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Merges ICAO fields from SegundoDocIdentidad into ResDocIdentidad. The decided values are
    ''' recomputed from the replaced OCRB fields.
    ''' </summary>
    Private Sub DecidirMejoresCamposICAO()
        Dim classDesicion As New ClassDNITomaDecisiones(ResDocIdentidad)

        Dim llamarATomaDesiciones As Boolean = False

        'NumerDocumentoOCRB

        If ResDocIdentidad.NumeroDocumentoConfianza < 100 Then
            ' The OCRB texts are compared, but the decided number is what is copied. Ties go to
            ' the second reading.
            If ResDocIdentidad.NumerDocumentoOCRB <> SegundoDocIdentidad.NumerDocumentoOCRB AndAlso
                    Not String.IsNullOrEmpty(SegundoDocIdentidad.NumerDocumentoOCRB) Then
                If ResDocIdentidad.NumeroDocumentoConfianza <= SegundoDocIdentidad.NumeroDocumentoConfianza Then
                    ResDocIdentidad.NumeroDocumento = SegundoDocIdentidad.NumeroDocumento
                    ResDocIdentidad.NumeroDocumentoConfianza = SegundoDocIdentidad.NumeroDocumentoConfianza
                End If
            End If
        End If

        'NombrePropio
        If ResDocIdentidad.NombrePropioConfianza < 90 Then
            ' The decided name is compared with the second reading's OCRB text. Then
            ' DecidirNombrePropio recomputes the name from the new OCRB value.
            If ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombrePropioCaraOCRB Then
                If String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) OrElse
                    (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioCaraOCRB) AndAlso
                    EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombrePropioCaraOCRB)) Then
                    ResDocIdentidad.NombrePropioCaraOCRB = SegundoDocIdentidad.NombrePropioCaraOCRB
                    DecidirNombrePropio(ResDocIdentidad)
                End If
            End If
        End If

        ' Surnames are reconsidered at 90 or less, while the given name is only reconsidered under
        ' 90.
        If ResDocIdentidad.NombreApellidoPrimeroConfianza <= 90 Then
            If ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroOCRB Then
                If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroOCRB) OrElse
                    (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroOCRB) AndAlso
                    EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoPrimeroOCRB)) Then
                    ResDocIdentidad.NombreApellidoPrimeroOCRB = SegundoDocIdentidad.NombreApellidoPrimeroOCRB

                    If ProcesarUnaSolaCara Then ResDocIdentidad.NombreApellidoPrimeroBis = String.Empty

                    DecidirApellidoPrimero(ResDocIdentidad)
                End If
            End If
        End If

        If ResDocIdentidad.NombreApellidoSegundoConfianza <= 90 Then
            If ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundoOCRB Then
                If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoOCRB) OrElse
                    (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoOCRB) AndAlso
                    EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoSegundoOCRB)) Then
                    ResDocIdentidad.NombreApellidoSegundoOCRB = SegundoDocIdentidad.NombreApellidoSegundoOCRB
                    DecidirApellidoSegundo(ResDocIdentidad)
                End If
            End If
        End If

        If ResDocIdentidad.FechaCaducidadConfianza <= 90 Then
            'Y el OCR viene con la misma confianza no entra
            If ResDocIdentidad.FechaCaducidadOCRB <> SegundoDocIdentidad.FechaCaducidadOCRB Then
                ' A second date is taken only if it parses as a date after formatting.
                If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidadOCRB) OrElse
                    (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidadOCRB) AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaCaducidadOCRB, True))) Then
                    ResDocIdentidad.FechaCaducidadOCRB = SegundoDocIdentidad.FechaCaducidadOCRB
                    DecidirFechaExpedYCaducidad(ResDocIdentidad)
                    llamarATomaDesiciones = True
                End If
            End If
        End If
        If ResDocIdentidad.FechaNacimientoConfianza < 90 Then
            If Not ResDocIdentidad.FechaNacimientoOCRB = SegundoDocIdentidad.FechaNacimientoOCRB Then
                If String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoOCRB) OrElse
                    (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimientoOCRB) AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaNacimientoOCRB, True))) Then
                    ResDocIdentidad.FechaNacimientoOCRB = SegundoDocIdentidad.FechaNacimientoOCRB
                    DecidirEntreFechasNacimiento(ResDocIdentidad)
                    llamarATomaDesiciones = True
                End If
            End If
        End If

        ' The expedition date is only rebuilt when both dates are valid, and either the document
        ' is a plain eDNI or it has no expedition date yet. Invalid dates are cleared only when a
        ' date was replaced.
        If llamarATomaDesiciones Then
            If Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso
                IsDate(ResDocIdentidad.FechaCaducidad) AndAlso
                Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso
                IsDate(ResDocIdentidad.FechaNacimiento) Then

                If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI OrElse String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) Then
                    ArreglarFechaExpConCaducidadyNacimiento(ResDocIdentidad)
                End If
            End If

            'Limpiar fechas ilógicas aquí porque seguro que serán caducidad o expedición OJO no hay que hacerlo cada vez
            LimpiarFechasNoValidas(ResDocIdentidad)
        End If

        'Sexo

        If ResDocIdentidad.SexoConfianza < 90 AndAlso String.IsNullOrEmpty(ResDocIdentidad.SexoOCRB) Then
            ' Sex is taken from the second reading only when the first had no ICAO sex and
            ' confidence under 90.
            If Not String.IsNullOrEmpty(SegundoDocIdentidad.SexoOCRB) Then
                ResDocIdentidad.SexoOCRB = SegundoDocIdentidad.SexoOCRB
                DecidirSexo(ResDocIdentidad)
            End If
        End If


        'Número de Soporte
        If ResDocIdentidad.NumeroSoporteConfianza < 100 Then
            If Not String.IsNullOrEmpty(SegundoDocIdentidad.NumeroSoporte) Then
                ' Ties go to the second reading.
                If ResDocIdentidad.NumeroSoporteConfianza <= SegundoDocIdentidad.NumeroSoporteConfianza Then
                    ResDocIdentidad.NumeroSoporte = SegundoDocIdentidad.NumeroSoporte
                    ResDocIdentidad.NumeroSoporteConfianza = SegundoDocIdentidad.NumeroSoporteConfianza
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes straight into ResDocIdentidad, so this reading replaces the first one instead of
    ''' merging.
    ''' </summary>
    Private Function ProcesarSegundoDatos_e_ICAO_SinSegmentar() As Resultado
        '----------------------------------------------------------------'
        ' Publica el datos                                               '
        ' de este bitmap                                                 '
        ' entrada imagen con transformaciones aplicadas                  '
        ' salida trozo de elemento o error                               '
        '----------------------------------------------------------------'

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Binarizo, a lo bruto
        Resultado = BinarizarSegundoDatos_eICAO_SinSegmentar()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        Resultado = HacerOcrCompleto()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        'Obtiene los valores
        Dim classDNI As New Class_eDNIObtenerDatos(ResDocIdentidad)
        Resultado = classDNI.ObtenerDatos_eDniB(arrOCR)

        Dim classDesicion As New ClassDNITomaDecisiones(ResDocIdentidad)
        Resultado = classDesicion.TomaDecisiones()

        'Devuelve el resultado
        Return Resultado
    End Function

    ''' <summary>
    ''' Same binarization as the unsegmented reading, but it parses into a new record and merges
    ''' both data and ICAO fields.
    ''' </summary>
    Private Function ProcesarDatos_e_ICAO_SinSegmentar_DobleLectura() As Resultado

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        'Binarizo, a lo bruto
        Resultado = BinarizarSegundoDatos_eICAO_SinSegmentar()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        Resultado = HacerOcrCompleto()

        If Resultado.Codigo <> EResultado.Correcto Then
            Return Resultado
        End If

        SegundoDocIdentidad = New ntnDocumentoIdentidad

        'Vasco 30
        If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30 Then
            SegundoDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30
        End If

        'Obtiene los valores
        Dim classDNI As New Class_eDNIObtenerDatos(SegundoDocIdentidad)
        Resultado = classDNI.ObtenerDatos_eDniB(arrOCR)

        Dim classDesicion As New ClassDNITomaDecisiones(SegundoDocIdentidad)
        Resultado = classDesicion.TomaDecisiones()

        DecidirMejoresCamposDatos()
        DecidirMejoresCamposICAO()


        'Devuelve el resultado
        Return Resultado

    End Function

    Private Function BinarizarSegundoDatos_eICAO_SinSegmentar() As Resultado
        '----------------------------------------------------------------'
        ' Binarizar la imagen                                            '
        ' entrada Imagen Original                                        '
        ' salida Imagen Segmentada y Binarizada                          '
        '----------------------------------------------------------------'

        'Se prepara el objeto Resultado 
        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        ' Cleared before cloning so the whole image is binarized at contrast 80.
        ModComponenteGdPicture.oGdPictureImaging.ResetROI()

        'Se binariza la imagen, separando el fondo del contenido
        imageid3 = ModComponenteGdPicture.oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)

        'Se comprueba que no ha habido ningún problema GDI+
        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        oGdPictureImaging.SetContrast(imageid3, 80)
        oGdPictureImaging.FxBlackNWhite(imageid3, 1) '1 es Isodata

        ' This second check covers the contrast and Isodata steps.
        If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
            Resultado.Codigo = EResultado.ErrorImagen
            Return Resultado
        End If

        'Devuelve el resultado
        Return Resultado
    End Function

    Private Sub InicializarCampos_Datos()
        ResDocIdentidad.LugarNacimiento = ""
        ResDocIdentidad.Localidad = ""
        ResDocIdentidad.Provincia = ""
        ResDocIdentidad.ProvinciaNacimiento = ""
        ResDocIdentidad.Domicilio = ""
        ResDocIdentidad.NombrePadres = ""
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

    ''' <summary>
    ''' Returns False when the ICAO number fails and there is no front-side number. It also returns
    ''' False when both numbers fail and the decision leaves confidence at 0. A valid front-side
    ''' number alone returns True.
    ''' </summary>
    Private Function ValidarNumeroCorrecto() As Boolean
        'Aquí valido que el número sea correcto y si no lo es pongo confianza 0

        If Not ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI_NIE, ResDocIdentidad.NumerDocumentoOCRB, "") Then
            'Hay veces que no hay ICAO y por tanto no hay NumerDocumentoOCRB
            If String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoCaraA) Then
                Return False
            ElseIf Not ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI_NIE, ResDocIdentidad.NumerDocumentoCaraA, "") Then
                Dim classDeciciones As New ClassDNITomaDecisiones(ResDocIdentidad)
                classDeciciones.DecidirEntreNumerosDNI()

                If ResDocIdentidad.NumeroDocumentoConfianza = 0 Then
                    Return False
                End If
            End If
        End If

        Return True

    End Function

    Private Sub DebugRecorte()
    End Sub

    Private Sub DebugPrintDatos(ByVal strTitulo As String)
    End Sub
    Private Sub DebugPrintOCR(ByVal strTitulo As String)
    End Sub

End Class
