Imports Lorvivex.CMC7Reader.Interfaces
Imports Lorvivex.BarcodeReader.Interfaces

''' <summary>
''' Clase temporal para procesar cheques
''' Por ahora no anda
''' </summary>
''' <remarks></remarks>
Friend Class Obtener_Cheques

    ''' <summary>
    ''' Reads the cheque code from face A, then retries on face B when needed. ResDocIdentidad is
    ''' updated in place, and the returned Resultado holds the code of the last reading done.
    ''' </summary>
    Public Function ProcesarCheque(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer, ImageIDCaraB As Integer) As Resultado
        Dim oRes As Resultado
        oRes = New Resultado
        oRes.Codigo = EResultado.Correcto

        Try

            'Clase para procesar cheques
            Dim oCheque As Class_ProcesarCheque
            oCheque = New Class_ProcesarCheque(ResDocIdentidad)

            Dim ImageIDTmp As Integer
            ' The zone is read once from the global and used for both faces.
            Dim zonaAnverso As ZonaImagen = glAsignarZonaimagen_Anverso

            '*****************************************************
            'Por defecto el reconocimiento se hace sobre la cara A
            '*****************************************************

            'En primer lugar seleccionamos el área de la imagen para hacer el reconocimiento
            If Not IsNothing(zonaAnverso) Then
                If zonaAnverso.Izda > 0 OrElse zonaAnverso.Alto > 0 _
                   OrElse zonaAnverso.Arriba > 0 OrElse zonaAnverso.Ancho > 0 Then
                    ' A returned ID of 0 is taken to mean the zone falls outside the image. Any
                    ' one of the four zone values above 0 selects the area.
                    ImageIDTmp = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, zonaAnverso.Izda, zonaAnverso.Arriba,
                                                                              zonaAnverso.Ancho, zonaAnverso.Alto)

                    'nos aseguramos que la imagen se teimento bien
                    If ImageIDTmp = 0 Then
                        oRes.Codigo = EResultado.ErrorImagen
                        oRes.Texto = "El área seleccionada en la imagen es superior al tamaño de esta. Redibuje el area seleccionada"
                        'En este caso reprocesamos la imagen entera
                        ImageIDTmp = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                        Return oRes
                    End If

                    'la primera se hace sobre el area seleccionada
                    oRes = oCheque.ObtenerChequeCaraAnt(ImageIDTmp, True)
                Else
                    'Reprocesamos la imagen entera
                    ImageIDTmp = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

                    'la primera se hace sobre la imagen entera
                    oRes = oCheque.ObtenerChequeCaraAnt(ImageIDTmp, False)
                End If
            Else
                'la primera se hace sobre la imagen entera
                ImageIDTmp = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                oRes = oCheque.ObtenerChequeCaraAnt(ImageIDTmp, False)
            End If

            'Liberamos la imagen temporal de la memoria
            oGdPictureImaging.ReleaseGdPictureImage(ImageIDTmp)

            ' A licence problem ends processing before the back side is tried, after the user has
            ' been shown a blocking message.
            If NoTengoLicenciaCMC7(oRes) Then Return oRes

            ' The back side is only tried when a second image exists and the front ended in
            ' ErrorOCR. Any other result, including ErrorImagen, keeps the front-side result.
            If ImageIDCaraB > 0 Then

                '*************************************************************************************
                'si en la cara A no le ha dado ekl resultado adecuado, probamos por la cara posterior,
                'donde las probabilidades de acertar, creo yo, son mucho mas altos.
                '*************************************************************************************

                If oRes.Codigo = EResultado.ErrorOCR Then

                    '*************************************************************************************
                    'Antes grabamos el numero de documento y las observaciones que iremos incluyendo 
                    '*************************************************************************************
                    Dim NumeroDocumentoOK As String
                    ' The retry on the back side may overwrite the number and notes, so they are
                    ' kept here and put back at the end if the back gives no number longer than
                    ' 20.
                    NumeroDocumentoOK = ResDocIdentidad.NumeroDocumento

                    Dim ObservacionesOK As String
                    ObservacionesOK = ResDocIdentidad.Observaciones

                    'En primer lugar seleccionamos el área de la imagen para hacer el reconocimiento
                    If Not IsNothing(zonaAnverso) Then
                        If zonaAnverso.Izda > 0 OrElse zonaAnverso.Alto > 0 _
                           OrElse zonaAnverso.Arriba > 0 OrElse zonaAnverso.Ancho > 0 Then
                            ' The back side is cut with the front zone,
                            ' glAsignarZonaimagen_Anverso, not with a zone of its own.
                            ImageIDTmp = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraB, zonaAnverso.Izda, zonaAnverso.Arriba,
                                                                              zonaAnverso.Ancho, zonaAnverso.Alto)

                            'nos aseguramos que la imagen se teimento bien
                            If ImageIDTmp = 0 Then
                                oRes.Codigo = EResultado.ErrorImagen
                                oRes.Texto = "El área seleccionada en la imagen es superior al tamaño de esta. Redibuje el area seleccionada"
                                'Liberamos la imagen temporal de la memoria
                                ImageIDTmp = oGdPictureImaging.ReleaseGdPictureImage(ImageIDTmp)
                                Return oRes
                            End If

                            'la primera se hace sobre el area seleccionada
                            oRes = oCheque.ObtenerChequeCaraAnt(ImageIDTmp, False)
                        Else
                            'Reprocesamos la imagen entera
                            ImageIDTmp = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)

                            'la primera se hace sobre la imagen entera
                            oRes = oCheque.ObtenerChequeCaraAnt(ImageIDTmp, False)
                        End If
                    Else
                        'la primera se hace sobre la imagen entera
                        ImageIDTmp = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                        oRes = oCheque.ObtenerChequeCaraAnt(ImageIDTmp, False)
                    End If

                    'Liberamos la imagen temporal de la memoria
                    oGdPictureImaging.ReleaseGdPictureImage(ImageIDTmp)

                    '*************************************************************************************
                    'solo lo cambiamos si tenemos un número mejor.
                    '***************************************************
                    If LaLongitudDelNumeroDocumentoPareceBuena(ResDocIdentidad) Then
                        ' The back side gave the good number, so the cheque was scanned upside
                        ' down. The faces are swapped: the types are fixed as ChequeA/ChequeB, the
                        ' two image paths are exchanged and CarasAlternadas records the swap.
                        ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.ChequeA
                        ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.ChequeB

                        Dim OldImagePath As String
                        OldImagePath = ResDocIdentidad.RutaImagenAnverso

                        ResDocIdentidad.RutaImagenAnverso = ResDocIdentidad.RutaImagenReverso
                        ResDocIdentidad.RutaImagenReverso = OldImagePath

                        ResDocIdentidad.CarasAlternadas = True
                    Else
                        'La grabamos , pues no hemos mejorado el resultado.
                        ResDocIdentidad.NumeroDocumento = NumeroDocumentoOK
                        ResDocIdentidad.Observaciones = ObservacionesOK
                    End If
                Else

                    'en el caso de tener buen numero de documento, no consideramos oportuno probar el reverso, ya que
                    'lo que podemos obtener no nos va a aportar gran cosa (la CPB, monto en letras y monto en numeros, normalmente)
                    ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.ChequeA
                    If ImageIDCaraB > 0 Then
                        ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.ChequeB
                    End If
                End If

            End If


        Catch ex As Exception
            '//Error al procesar cédula fuerza el formulario manual
            oRes.Codigo = EResultado.ErrorProcesar
            ' Any exception is reported with this fixed text; the exception message is not kept.
            oRes.Texto = "Error al procesar cheque (ObtenerChequeCaraAnt)"
        End Try

        Return oRes
    End Function


    ''' <summary>
    ''' Data el hecho de que los cheques pueden estar al revés, este función intenta delimitar si he leído mal un documento
    ''' y necesito rotar la imagen entera 180º
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HeleidoMalChequeyNecesitoRotar(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer, ImageIDCaraB As Integer) As Boolean

        'Lo primero es hacer un laberinto, si el número de documento devuelto no está vació; empezamos a 
        'mirarlo con lupa.
        If String.IsNullOrEmpty(ResDocIdentidad.NumeroDocumento) Then
            Return True
        Else

            '************************************************************************
            'Si lo grabamos un resultádo con longitud menor de 20, sabemmos que no es 
            'un número de cheque válido.
            '************************************************************************
            '************************************************************************
            'Encontrado un caso, si en el número de documento vienen este caracter
            'significa que el programar de cheques lo ha interpretado mal, asi que
            'forzamos un rotar.

            '************************************************************************
            'Hemos encontrado un caso, si en el número de cheque encontramos el caracter
            '// entonces tambien hay que rotarlo.
            '************************************************************************
            If Not LaLongitudDelNumeroDocumentoPareceBuena(ResDocIdentidad) Then
                Return True
            ElseIf (ResDocIdentidad.NumeroDocumento.Contains("__")) Then
                ' A number containing "__" or "//" also counts as misread, even when its length is
                ' good.
                Return True
            ElseIf (ResDocIdentidad.NumeroDocumento.Contains("//")) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Data el hecho de que los cheques pueden estar al revés, este función intenta delimitar si he leído mal un documento
    ''' y necesito invertir las caras, ( la cara A por la B), es decir, girar el cheque.
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="ImageIDCaraB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HeLeidoMalChequeYNecesitoInvertirCaras(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ImageIDCaraA As Integer,
                                                           ImageIDCaraB As Integer) As Boolean
        ' Unlike HeleidoMalChequeyNecesitoRotar, only an empty or short number means swapping
        ' faces; the "__" and "//" patterns do not.
        If String.IsNullOrEmpty(ResDocIdentidad.NumeroDocumento) Then
            Return True
        Else

            '************************************************************************
            'Si lo grabamos un resultádo con longitud menor de 20, sabemmos que no es 
            'un número de cheque válido.
            '************************************************************************
            If Not LaLongitudDelNumeroDocumentoPareceBuena(ResDocIdentidad) Then
                Return True

            Else
                Return False
            End If
        End If
    End Function

    Private Function LaLongitudDelNumeroDocumentoPareceBuena(ByRef ResDocIdentidad As ntnDocumentoIdentidad) As Boolean

        ' Strictly more than 20 characters counts as good, so a number of exactly 20 is treated as
        ' a failed read. Throws if NumeroDocumento is Nothing; in ProcesarCheque that lands in the
        ' Catch as ErrorProcesar.
        Return ResDocIdentidad.NumeroDocumento.Length > 20

    End Function

    ''' <summary>
    ''' Returns True only for LicenseProblem, and shows a modal MsgBox that blocks until it is
    ''' dismissed.
    ''' </summary>
    Private Function NoTengoLicenciaCMC7(vres As Resultado) As Boolean

        Dim Problema As Boolean
        Problema = (vres.Codigo = EResultado.LicenseProblem)

        If Problema Then
            MsgBox("La lectura CMC7 es una característica avanzada de DigiIdentidad, y debe ser" & Environment.NewLine &
                   "activada en la pantalla de opciones, siguiendo las instrucciones pertinentes.")
        End If
        Return Problema

    End Function


End Class
