' Reads data fields from an NIE Verde card image: it crops a data band, binarizes it with
' GdPicture, runs OCR and parses the lines into ResDocIdentidad. Obtener_Datos_NIEVerde_CaraA runs
' the crop and a first binarize, OCR and validate pass. The correction code left in
' intCorregirDocTipoCorrecion then decides whether a second pass runs at another contrast, and
' DecidirMejoresCamposDatos merges that pass's fields into the first result. The image handles,
' the OCR line array and the correction code are instance fields shared by these steps, so the
' steps only work in this order on one instance. The caller must assign ResDocIdentidad before the
' first call, because the first step writes into it.
Imports GdPicture9

Friend Class Obtener_NIEVerde_CaraA

#Region " Variables "
    ''' <summary>
    ''' Handle of the caller's image. This class clones and crops from it but never releases it.
    ''' </summary>
    Private ImageOriginalColor As Integer
    ''' <summary>
    ''' Handle of the cropped data band, or of a full clone of the original when cropping fails.
    ''' Both passes clone from it, and the main function releases it on each of its return paths
    ''' after the crop.
    ''' </summary>
    Private ImageRecortadaAreaICAO_O_Completa As Integer

    ''' <summary>
    ''' Cleaned OCR lines from the latest OCR call. The validation and the second pass read them,
    ''' and a Nothing value makes ValidarPrimeroSegmentado set code 5.
    ''' </summary>
    Private arrOCR() As String

    ''' <summary>
    ''' Correction code read by the main function after the first pass: 0 stops, 11 is reported as
    ''' ImagenVolteada, and 2, 3 or 4 run a second pass with contrast 80, -45 or -80. Code 5 matches
    ''' no case.
    ''' </summary>
    Private intCorregirDocTipoCorrecion As Int16

#End Region


    ''' <summary>
    ''' Handle of the working binarized clone. Each binarize step overwrites it, so the main
    ''' function releases and zeroes it after the first pass before the second pass fills it again.
    ''' </summary>
    Private imageid3 As Integer = 0

    ''' <summary>
    ''' Record filled by the first pass and then improved by the merge. It must be assigned before
    ''' the main function runs, since InicializarCampos_Datos writes into it at once.
    ''' </summary>
    Public ResDocIdentidad As ntnDocumentoIdentidad
    ''' <summary>
    ''' New record created for each second pass so its readings can be compared field by field with
    ''' ResDocIdentidad.
    ''' </summary>
    Private SegundoDocIdentidad As ntnDocumentoIdentidad

    Private NumeroDNICorrecto As Boolean
    Private TerceroIcaoOscuro As Boolean = True

    ''' <summary>
    ''' Crop rectangle, computed by ObtenerImagenAreaDatos from the original image size.
    ''' </summary>
    Private nTop As Integer = 0
    Private nLeft As Integer = 0
    Private nWidth As Integer = 0
    Private nHeight As Integer = 0
    ''' <summary>
    ''' Used only by BinarizarSegundoDatos. The main function overwrites the default 10 before every
    ''' call that reaches it.
    ''' </summary>
    Private ValorContraste As Integer = 10
    ''' <summary>
    ''' Set to True when the crop fails and the full image is used instead.
    ''' </summary>
    Private EsCompleta As Boolean = False
    Private vHacerCorreccion As Boolean

    ''' <summary>
    ''' Returns the first pass's result code, ErrorImagen for a zero handle, ImagenVolteada for code
    ''' 11, or ErrorOCR with the exception message.
    ''' </summary>
    Public Function Obtener_Datos_NIEVerde_CaraA(ImageIDCaraA As Integer, Optional ImageIDCaraB As Integer = 0) As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        ' Cleared so that a code left by an earlier call on this instance cannot steer this one.
        intCorregirDocTipoCorrecion = 0
        Try
            ' A zero handle is rejected before any field or image is touched.
            If IsNothing(ImageIDCaraA) OrElse ImageIDCaraA = 0 Then
                res.Codigo = EResultado.ErrorImagen
                res.Texto = "No ha pasado ninguna imagen del reverso de un eDNI, para ser leída por OCR en la función Obtener_Datos_NieAntiguo_CaraB"
                Return res
            End If

            ' Clears the text fields so values from a previous document cannot win the later
            ' comparisons.
            InicializarCampos_Datos()

            ImageOriginalColor = ImageIDCaraA

            '-- Obtenemos la imágen Recortada del área de los datos
            res = ObtenerImagenAreaDatos()
            ' On a nonzero code from the crop, the crop handle is released and replaced by a clone
            ' of the whole image, so OCR still runs on the full picture.
            If res.Codigo Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                ImageRecortadaAreaICAO_O_Completa = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
                EsCompleta = True

            End If

            '-- Comprobamos si existen los datos como están puestos
            res = ProcesarPrimeroSegmentado()
            ' The first pass's binarized clone is no longer needed. Zeroing it stops the final
            ' cleanup from releasing it a second time.
            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
            imageid3 = 0

            ' A nonzero code from the first pass is returned unchanged.
            If res.Codigo Then
                '- Si han pasado el lavado de cara, liberamos imagenes y salimos
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Return res
            Else
                ' Code 0 here means ValidarSegundos_Datos found no field weak enough to retry.
                If intCorregirDocTipoCorrecion = 0 Then
                    oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                    Return res
                ElseIf intCorregirDocTipoCorrecion = 11 Then
                    res.Codigo = EResultado.ImagenVolteada
                    oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                    Return res
                End If
            End If
            '- SI NO EXISTE NINGUNA DE ESTAS OPCIONES, VAMOS A BUSCAR...

            DebugPrintDatos("eDNI Primera Lectura")

            '---------------------------------
            '---- SEGUNDA ENTRADA ----
            '---------------------------------
            Select Case intCorregirDocTipoCorrecion
                ' Each code picks the contrast that BinarizarSegundoDatos applies.
                ' ProcesarSegundoDatos's result is not stored, so res still carries the first
                ' pass's code.
                Case 2
                    ValorContraste = 80
                    ProcesarSegundoDatos()
                Case 3
                    ValorContraste = -45
                    ProcesarSegundoDatos()
                Case 4
                    ValorContraste = -80
                    ProcesarSegundoDatos()
            End Select

        Catch ex As Exception
            ' Any exception from imaging, OCR or parsing becomes ErrorOCR with its message, and
            ' the cleanup below still runs.
            res.Codigo = EResultado.ErrorOCR
            res.Texto = ex.Message
        End Try

        'Ponemos el ROI como antes para que no afecte a la otra lectura
        oGdPictureImaging.ResetROI()

        oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)

        ' After a second pass its clone is still held in imageid3, so it is released here.
        If imageid3 <> 0 Then oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = 0

        Return res
    End Function

    ''' <summary>
    ''' Crops a band that starts a quarter of the way down and is the height minus 2.4 times that
    ''' offset tall. It starts at x 5 and spans the width less 50 pixels. For height 1000 and width
    ''' 1600 this gives top 250, height 1000 - 600 = 400, left 5 and width 1550.
    ''' </summary>
    Public Function ObtenerImagenAreaDatos() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto


        'Ocupa de 0 a 60 + Domicilio
        '-- Busca gran parte del documento ... 0-38

        nTop = oGdPictureImaging.GetHeight(ImageOriginalColor)
        ' Assigning the Double quotient to an Integer rounds it to the nearest even value, so a
        ' height of 1002 gives 250.5, stored as 250.
        nTop = nTop / 4
        nHeight = oGdPictureImaging.GetHeight(ImageOriginalColor) - (nTop * 2.4)

        nLeft = 5
        nWidth = oGdPictureImaging.GetWidth(ImageOriginalColor) - (nLeft * 10)


        '-- Precedemos a recortar la imágen del área de datos del eDNI
        ImageRecortadaAreaICAO_O_Completa = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageOriginalColor, nLeft, nTop, nWidth, nHeight)

        ' GetStat reports the status of the last GdPicture call, here the crop, and any failure is
        ' returned as ErrorImagen.
        If oGdPictureImaging.GetStat() <> GdPictureStatus.OK Then
            res.Codigo = EResultado.ErrorImagen
            Return res
        End If


        Return res
    End Function

    ''' <summary>
    ''' Runs binarize, OCR and validate, and stops at the first step that returns a nonzero code.
    ''' Otherwise it returns the validation's result.
    ''' </summary>
    Private Function ProcesarPrimeroSegmentado() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto


        'Binarizamos
        res = BinarizarPrimeroSegmentado()
        If res.Codigo Then
            Return res
        End If

        'Hacer OCR
        res = HacerOcrSoloDatos()

        If res.Codigo Then
            Return res
        End If

        'Validar OCR
        res = ValidarPrimeroSegmentado()

        Select Case res.Codigo
            Case EResultado.Correcto

            Case Else

        End Select

        Return res
    End Function

    ''' <summary>
    ''' Binarizes a clone of the crop with no contrast change or dilation, then deskews it. The crop
    ''' itself stays unchanged so a second pass can start from it again.
    ''' </summary>
    Private Function BinarizarPrimeroSegmentado() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageRecortadaAreaICAO_O_Completa)

        If oGdPictureImaging.GetStat() <> GdPictureStatus.OK Then
            res.Codigo = EResultado.ErrorImagen
            Return res
        End If

        ' Clears any region of interest so the filters act on the whole clone.
        oGdPictureImaging.ResetROI()

        oGdPictureImaging.FxBlackNWhite(imageid3)

        oGdPictureImaging.AutoDeskew(imageid3)

        Return res
    End Function

    ''' <summary>
    ''' Parses arrOCR into ResDocIdentidad. When the parse code is zero, it runs the decision step
    ''' and then ValidarSegundos_Datos to set the correction code. The decision step's result is
    ''' returned, and ValidarSegundos_Datos's result is dropped.
    ''' </summary>
    Private Function ValidarPrimeroSegmentado() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        ' Reset so that only this pass's checks decide the code.
        intCorregirDocTipoCorrecion = 0

        Dim ObtieneDatos As New Class_NIEVerdeObtenerDatos(ResDocIdentidad)

        ' A missing line array skips parsing and sets code 5 while still returning Correcto.
        If arrOCR Is Nothing Then
            intCorregirDocTipoCorrecion = 5
            Return res
        End If


        res = ObtieneDatos.ObtenerDatos_NIEVerdeA(arrOCR)

        If res.Codigo Then

            Return res
        Else

            Dim Tomardecisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
            res = Tomardecisiones.TomaDecisiones()


            ValidarSegundos_Datos()
        End If

        Return res
    End Function

    ''' <summary>
    ''' Alternative OCR of the working image with other numeric settings, a character set without
    ''' ",;:" and LimpiarArrayOCR_eDniB as the cleaner.
    ''' </summary>
    Private Function HacerOcrCompleto() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        ReDim arrOCR(0)
        Dim strResOCR As String = String.Empty
        res = OCRDoc(imageid3, strResOCR, 2, 16, 45, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿()")
        arrOCR = strResOCR.Split(vbCr)
        arrOCR = LimpiarArrayOCR_eDniB(arrOCR)

        DebugPrintOCR("OCR Completo")

        Return res
    End Function

    ''' <summary>
    ''' OCRs imageid3 with the data-field settings and a character set that, unlike
    ''' HacerOcrCompleto's, includes ",;:". The text is then split into lines and cleaned with
    ''' LimpiarArrayOCR_NIEVerdeCaraA.
    ''' </summary>
    Private Function HacerOcrSoloDatos() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        Dim strResOCR As String = String.Empty

        res = OCRDoc(imageid3, strResOCR, 2, 14, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿(),;:")
        ' Splitting on vbCr alone leaves any line-feed characters inside the resulting lines.
        Dim arrResOCR As String() = strResOCR.Split(vbCr)
        arrOCR = LimpiarArrayOCR_NIEVerdeCaraA(arrResOCR)
        DebugPrintOCR("OCR DATOS")

        Return res
    End Function

    ''' <summary>
    ''' Binarizes with ValorContraste, OCRs, parses into a new SegundoDocIdentidad and runs the
    ''' decision step on it. It then merges the better fields into ResDocIdentidad, and the merge
    ''' runs whatever code the parse returned.
    ''' </summary>
    Private Function ProcesarSegundoDatos() As Resultado

        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        'Binarizamos
        res = BinarizarSegundoDatos()
        If res.Codigo Then
            Return res
        End If

        'Hacer OCR
        res = HacerOcrSoloDatos()
        If res.Codigo Then
            Return res
        End If

        'procesa OCR
        If Not IsNothing(arrOCR) AndAlso arrOCR.Length >= 1 Then
            SegundoDocIdentidad = New ntnDocumentoIdentidad
            Dim ObtieneDatos As New Class_NIEVerdeObtenerDatos(SegundoDocIdentidad)
            res = ObtieneDatos.ObtenerDatos_NIEVerdeA(arrOCR)
            Dim Tomardecisiones As New Class_ExtranjTomaDecisiones(SegundoDocIdentidad)
            Tomardecisiones.TomaDecisiones()
            DecidirMejoresCamposDatos()
        Else
            '--No habia resultado    
            res.Codigo = EResultado.ErrorOCR
        End If

        Return res
    End Function

    ''' <summary>
    ''' Works like the first binarization, but applies ValorContraste first and adds a 4-neighbour
    ''' bitonal dilation before the deskew.
    ''' </summary>
    Private Function BinarizarSegundoDatos() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageRecortadaAreaICAO_O_Completa)

        If oGdPictureImaging.GetStat() <> GdPictureStatus.OK Then
            res.Codigo = EResultado.ErrorImagen
            Return res
        End If


        oGdPictureImaging.ResetROI()

        oGdPictureImaging.SetContrast(imageid3, ValorContraste)
        oGdPictureImaging.FxBlackNWhite(imageid3)

        ' Code 4, paired with contrast -80, is the only code binarized without dilation.
        If intCorregirDocTipoCorrecion <> 4 Then oGdPictureImaging.FxBitonalDilate4(imageid3)
        oGdPictureImaging.AutoDeskew(imageid3)

        Return res
    End Function

    ''' <summary>
    ''' Merges SegundoDocIdentidad into ResDocIdentidad one field at a time. Each field has its own
    ''' confidence ceiling, tie rule and content check. Several branches copy the first record's
    ''' value back into SegundoDocIdentidad so both records agree.
    ''' </summary>
    Private Sub DecidirMejoresCamposDatos()
        Dim Tomardecisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)

        '--Numero de documento
        If ResDocIdentidad.NumeroDocumentoConfianza < 100 Then
            If ResDocIdentidad.NumeroDocumento <> SegundoDocIdentidad.NumeroDocumento Then
                If Not String.IsNullOrEmpty(SegundoDocIdentidad.NumeroDocumento) Then
                    If ResDocIdentidad.NumeroDocumentoConfianza <= SegundoDocIdentidad.NumeroDocumentoConfianza Then
                        If SegundoDocIdentidad.NumeroDocumento.Length = 9 Then 'Es Caso especifico de NIE Verde
                            ResDocIdentidad.NumeroDocumento = SegundoDocIdentidad.NumeroDocumento
                            ResDocIdentidad.NumeroDocumentoConfianza = SegundoDocIdentidad.NumeroDocumentoConfianza
                        End If

                    End If
                End If
            End If
        End If

        '--Nombre Propio
        If Not ResDocIdentidad.NombrePropioConfianza >= 90 Then
            If ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombrePropio Then
                If String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropio) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombrePropio)) Then
                    If Not EsCadenaSoloLetras(ResDocIdentidad.NombrePropio) Then
                        ResDocIdentidad.NombrePropio = SegundoDocIdentidad.NombrePropio
                        ResDocIdentidad.NombrePropioConfianza = SegundoDocIdentidad.NombrePropioConfianza
                    Else
                        ResDocIdentidad.NombrePropioCaraOCRB = SegundoDocIdentidad.NombrePropio
                        DecidirNombrePropio(ResDocIdentidad)
                    End If
                End If
            End If
        End If

        '--Primer Apellido
        If ResDocIdentidad.NombreApellidoPrimeroConfianza <= SegundoDocIdentidad.NombreApellidoPrimeroConfianza Then
            If ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimero Then
                If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimero) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoPrimero)) Then
                    ResDocIdentidad.NombreApellidoPrimeroOCRB = SegundoDocIdentidad.NombreApellidoPrimero
                    ResDocIdentidad.NombreApellidoPrimeroBis = String.Empty 'Así en el Proceso de Decidir lo rellenará el campo "NombreApellidoPrimero" con el valor del campo "NombreApellidoPrimeroOCRB"
                    DecidirApellidoPrimero(ResDocIdentidad)
                End If
            End If
        End If


        ' Follows the same route through NombreApellidoSegundoOCRB, but is gated by a fixed
        ' ceiling of 90 instead of a comparison.
        If ResDocIdentidad.NombreApellidoSegundoConfianza <= 90 Then
            If ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundo Then
                If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundo) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoSegundo)) Then
                    ResDocIdentidad.NombreApellidoSegundoOCRB = SegundoDocIdentidad.NombreApellidoSegundo
                    DecidirApellidoSegundo(ResDocIdentidad)
                End If
            End If
        End If


        ' The birthplace is adopted when the second reading is letters-only and at least as
        ' confident, or when the confidences are exactly 50 and 45. A Provincias key is taken when
        ' the first confidence is below 90. Every branch that does not adopt copies the first
        ' value and confidence into SegundoDocIdentidad.
        If ResDocIdentidad.LugarNacimiento <> SegundoDocIdentidad.LugarNacimiento Then
            If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.LugarNacimiento)) Then
                If ResDocIdentidad.LugarNacimientoConfianza <= SegundoDocIdentidad.LugarNacimientoConfianza OrElse (ResDocIdentidad.LugarNacimientoConfianza = 50 AndAlso SegundoDocIdentidad.LugarNacimientoConfianza = 45) Then
                    If EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.LugarNacimiento) Then
                        If Provincias.ExisteClave(SegundoDocIdentidad.LugarNacimiento) AndAlso ResDocIdentidad.LugarNacimientoConfianza < 90 Then 'Es una provincia Española y se entiende que tenga prioridad
                            ResDocIdentidad.LugarNacimiento = SegundoDocIdentidad.LugarNacimiento
                            ResDocIdentidad.LugarNacimientoConfianza = SegundoDocIdentidad.LugarNacimientoConfianza
                        ElseIf ResDocIdentidad.LugarNacimientoConfianza = 0 AndAlso ResDocIdentidad.LugarNacimientoConfianza = SegundoDocIdentidad.LugarNacimientoConfianza AndAlso Not EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.LugarNacimiento) Then 'No tiene solo letras y esta en el segundo segmentado con lo que se entiende que es el correcto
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


        '--Localidad
        If ResDocIdentidad.LocalidadConfianza < 95 Then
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


        '--Provincia
        If ResDocIdentidad.ProvinciaConfianza < 95 Then
            If String.IsNullOrEmpty(ResDocIdentidad.Provincia) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.Provincia) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.Provincia)) Then
                If ResDocIdentidad.Provincia <> SegundoDocIdentidad.Provincia Then
                    If ResDocIdentidad.ProvinciaConfianza <= SegundoDocIdentidad.ProvinciaConfianza Then
                        ResDocIdentidad.Provincia = SegundoDocIdentidad.Provincia
                        ResDocIdentidad.ProvinciaConfianza = SegundoDocIdentidad.ProvinciaConfianza
                    End If
                End If
            End If
        End If

        ' A strictly higher second confidence wins. On a tie, a letters-only second value replaces
        ' only a first value shorter than 3 characters: for example, "AB" at 60 against "ABCDE" at
        ' 60 is replaced.
        If ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            If String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.ProvinciaNacimiento)) Then
                If ResDocIdentidad.ProvinciaNacimiento <> SegundoDocIdentidad.ProvinciaNacimiento Then
                    If ResDocIdentidad.ProvinciaNacimientoConfianza < SegundoDocIdentidad.ProvinciaNacimientoConfianza Then
                        ResDocIdentidad.ProvinciaNacimiento = SegundoDocIdentidad.ProvinciaNacimiento
                        ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza
                    ElseIf ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.ProvinciaNacimiento) Then 'Para provisncias solo letras le doy preeminencia a las mas cortas
                        If ResDocIdentidad.ProvinciaNacimiento.Length < 3 Then
                            ResDocIdentidad.ProvinciaNacimiento = SegundoDocIdentidad.ProvinciaNacimiento
                            ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza
                        End If
                    End If
                End If
            End If
        End If

        '--Domicilio
        If String.IsNullOrEmpty(ResDocIdentidad.Domicilio) OrElse (ResDocIdentidad.Domicilio <> SegundoDocIdentidad.Domicilio AndAlso (Not String.IsNullOrEmpty(SegundoDocIdentidad.Domicilio) AndAlso Not EsCadenaSoloLetrasConSeparadorPadres(SegundoDocIdentidad.Domicilio))) Then
            If ResDocIdentidad.DomicilioConfianza < SegundoDocIdentidad.DomicilioConfianza Then
                If ResDocIdentidad.Domicilio.Length < SegundoDocIdentidad.Domicilio.Length Then
                    ResDocIdentidad.Domicilio = SegundoDocIdentidad.Domicilio
                    ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza
                End If
            End If
        End If

        ' After that, any non-empty second address with higher confidence is taken, whatever its
        ' length.
        If ResDocIdentidad.DomicilioConfianza < SegundoDocIdentidad.DomicilioConfianza Then
            If Not String.IsNullOrEmpty(SegundoDocIdentidad.Domicilio) Then
                ResDocIdentidad.Domicilio = SegundoDocIdentidad.Domicilio
                ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza
            End If
        End If


        '--Fecha Expedición DNI
        If ResDocIdentidad.FechaExpedicionConfianza < SegundoDocIdentidad.FechaExpedicionConfianza OrElse (ResDocIdentidad.FechaExpedicionConfianza = SegundoDocIdentidad.FechaExpedicionConfianza AndAlso intCorregirDocTipoCorrecion = 5) Then
            If ResDocIdentidad.FechaExpedicion <> SegundoDocIdentidad.FechaExpedicion AndAlso ((String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion)) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaExpedicion) AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaExpedicion)))) Then
                ResDocIdentidad.FechaExpedicion = SegundoDocIdentidad.FechaExpedicion
                ResDocIdentidad.FechaExpedicionConfianza = SegundoDocIdentidad.FechaExpedicionConfianza
            End If
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaExpedicion) Then
            ResDocIdentidad.FechaExpedicion = SegundoDocIdentidad.FechaExpedicion
            ResDocIdentidad.FechaExpedicionConfianza = SegundoDocIdentidad.FechaExpedicionConfianza
        End If

        '--Codigo pais
        If ResDocIdentidad.CodigoPaisConfianza < 95 Then
            If (String.IsNullOrEmpty(ResDocIdentidad.Nacion) OrElse Not String.IsNullOrEmpty(SegundoDocIdentidad.Nacion)) Then
                If ResDocIdentidad.Nacion <> SegundoDocIdentidad.Nacion Then
                    If ResDocIdentidad.CodigoPaisConfianza < SegundoDocIdentidad.CodigoPaisConfianza Then
                        ResDocIdentidad.CodigoPais = SegundoDocIdentidad.CodigoPais
                        ResDocIdentidad.CodigoPaisConfianza = SegundoDocIdentidad.CodigoPaisConfianza
                        ResDocIdentidad.Nacion = SegundoDocIdentidad.Nacion
                    ElseIf ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.ProvinciaNacimiento) AndAlso ResDocIdentidad.ProvinciaNacimiento.Length < 3 Then
                        ResDocIdentidad.CodigoPais = SegundoDocIdentidad.CodigoPais
                        ResDocIdentidad.CodigoPaisConfianza = SegundoDocIdentidad.CodigoPaisConfianza
                        ResDocIdentidad.Nacion = SegundoDocIdentidad.Nacion
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only text fields are cleared here, and the confidence values keep whatever they held before.
    ''' </summary>
    Private Sub InicializarCampos_Datos()
        ResDocIdentidad.NumerDocumentoCaraA = ""

        ResDocIdentidad.NombreApellidoPrimeroBis = ""
        ResDocIdentidad.NombreApellidoSegundoBis = ""
        ResDocIdentidad.NombrePropioBis = ""

        ResDocIdentidad.FechaNacimientoCaraA = ""

        ResDocIdentidad.LugarNacimiento = ""
        ResDocIdentidad.ProvinciaNacimiento = ""
        ResDocIdentidad.Domicilio = ""
        ResDocIdentidad.Localidad = ""
        ResDocIdentidad.Provincia = ""
        ResDocIdentidad.Nacion = ""
        ResDocIdentidad.CodigoPaisCaraA = ""
    End Sub

    ''' <summary>
    ''' Accepts the number when NumerDocumentoOCRB passes ComprobarNumDoc with type 1, or else when
    ''' NumerDocumentoCaraA is non-empty and passes. Failing both, it is accepted when
    ''' DecidirEntreNumerosNIE leaves a nonzero NumeroDocumentoConfianza.
    ''' </summary>
    Private Function ValidarNumeroCorrecto() As Boolean

        Dim TipoCodigo As Integer = 1
        Dim Codigo As String = ResDocIdentidad.NumerDocumentoOCRB
        Dim MensError As String = ""

        'Si ha pasado la prueba, no hace la segunda lectura
        If Not ComprobarNumDoc(TipoCodigo, Codigo, MensError) Then
            If String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoCaraA) Then Return False
            Dim TipoCodigo1 As Integer = 1
            Dim Codigo1 As String = ResDocIdentidad.NumerDocumentoCaraA
            MensError = ""
            If Not ComprobarNumDoc(TipoCodigo1, Codigo1, MensError) Then
                Dim ObjTomaDesiciones_ As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
                ObjTomaDesiciones_.DecidirEntreNumerosNIE()
                If ResDocIdentidad.NumeroDocumentoConfianza = 0 Then
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Empty body, so calls to it have no effect.
    ''' </summary>
    Private Sub DebugPrintDatos(strTitulo As String)
    End Sub

    ''' <summary>
    ''' Empty body, so calls to it have no effect.
    ''' </summary>
    Private Sub DebugPrintOCR(strTitulo As String)
    End Sub

    ''' <summary>
    ''' Sets the correction code from ResDocIdentidad's confidences and always returns Correcto. The
    ''' checks run in order, and the later ones only move the code between 2 and 3.
    ''' </summary>
    Private Function ValidarSegundos_Datos() As Resultado

        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        intCorregirDocTipoCorrecion = 0

        ' With the number, birth date and country code all at confidence 0, a name confidence
        ' below 12 or a missing birth province gives 11.
        If ResDocIdentidad.NumeroDocumentoConfianza = 0 AndAlso ResDocIdentidad.FechaNacimientoConfianza = 0 AndAlso ResDocIdentidad.CodigoPaisConfianza = 0 Then
            If ResDocIdentidad.NombrePropioConfianza < 12 OrElse String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) Then
                intCorregirDocTipoCorrecion = 11
                Return res
            End If
        End If

        ' With the same zero triple, a name confidence from 12 to 25 gives 4, because a missing
        ' birth province has already returned 11. A name confidence of 20 gives 4, while 30 falls
        ' through to the checks below.
        If ResDocIdentidad.NumeroDocumentoConfianza = 0 AndAlso ResDocIdentidad.FechaNacimientoConfianza = 0 AndAlso ResDocIdentidad.CodigoPaisConfianza = 0 Then
            If ResDocIdentidad.NombrePropioConfianza <= 25 OrElse String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) Then
                intCorregirDocTipoCorrecion = 4
                Return res
            End If
        End If

        ' A number confidence below 85 starts the retry at 2. At 85 or above the code stays 0, and
        ' the checks below cannot change it.
        If ResDocIdentidad.NumeroDocumentoConfianza < 85 Then
            intCorregirDocTipoCorrecion = 2 'Numero Documento
        End If

        If String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse ResDocIdentidad.FechaNacimientoConfianza = 0 Then
            If intCorregirDocTipoCorrecion = 2 Then
                intCorregirDocTipoCorrecion = 3 'nombrePropio/Numero Documento
            End If
        End If

        If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) OrElse ResDocIdentidad.LugarNacimientoConfianza = 0 Then
            If intCorregirDocTipoCorrecion = 2 Then
                intCorregirDocTipoCorrecion = 3 'Numero Documento
            End If
        End If

        ' A missing birth province, or one at confidence 75 or less, turns 3 back into 2. For
        ' example, number confidence 60 and an empty birth date give 3, and a birth-province
        ' confidence of 70 then gives 2, so contrast 80 is used.
        If String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse ResDocIdentidad.ProvinciaNacimientoConfianza <= 75 Then
            If intCorregirDocTipoCorrecion = 3 Then
                intCorregirDocTipoCorrecion = 2 'Numero Documento
            End If
        End If

        Return res
    End Function
End Class
