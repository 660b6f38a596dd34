Imports Lorvivex.DigiIdentidad.Core.Interface


''' <summary>
''' Scores and cleans the fields of one identity document held in _DNI. Every public method changes
''' that object in place.
''' </summary>
Friend Class ClassDNITomaDecisiones
    Private WithEvents _DNI As obmezaDocumentoIdentidad

    ''' <summary>
    ''' The argument is converted implicitly to obmezaDocumentoIdentidad. An object of another
    ''' type fails here with an InvalidCastException.
    ''' </summary>
    Public Sub New(ByVal DNI As Object)
        _DNI = DNI
    End Sub
    Public Function TomaDecisiones() As Resultado
        TomaDecisiones = New Resultado
        TomaDecisiones.Codigo = EResultado.Correcto
        ' On Error Resume Next covers every step below. An error in any called method, including
        ' one raised inside DecidirEntreNumerosDNI, which has no handler of its own, skips the
        ' rest of that call and continues with the next statement here. The result code always
        ' stays Correcto.
        On Error Resume Next
        DecidirNombrePropio(_DNI)
        DecidirApellidoPrimero(_DNI)
        DecidirApellidoSegundo(_DNI)
        DecidirSexo(_DNI)
        ' AsignarProvNacimientoConfianza reads LugarNacimientoConfianza and
        ' AsignarProvinciaConfianza reads LocalidadConfianza. These four calls must keep this
        ' order.
        AsignarLocalidadConfianza()
        AsignarLugarNacimientoConfianza()
        AsignarProvNacimientoConfianza()
        AsignarProvinciaConfianza()
        AsignarNacidoExtranjero()
        DecidirFechaExpedYCaducidad(_DNI)
        DecidirEntreFechasNacimiento(_DNI)
        DecidirEntreNumerosDNI()
        ' The expedition date is derived only when both the expiry and birth dates parse. It must
        ' run after the two date decisions so that it uses the decided values.
        If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso IsDate(_DNI.FechaCaducidad) AndAlso Not String.IsNullOrEmpty(_DNI.FechaNacimiento) AndAlso IsDate(_DNI.FechaNacimiento) Then
            ' For eDNI and eDNI30 the expedition date is recomputed even when one was read. Other
            ' types get it only when it is empty.
            If _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI OrElse _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI30 OrElse String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
                'Comprobando fecha de expedición y la sacamos de la fecha caducidad y la fecha de nacimiento
                If _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI30 Then
                    ArreglarFechaExpConCaducidadyNacimientoedni30(_DNI)
                Else
                    ArreglarFechaExpConCaducidadyNacimiento(_DNI)
                End If
            End If

        End If
        ' This runs after the derivation, so a derived expedition date also passes through it.
        LimpiarFechasNoValidas(_DNI)
        AsignarNombresPadresConfianza()
        AsignarDomicilioConfianza()
        ' The country is set to Spain at full confidence whatever was read.
        _DNI.CodigoPais = "ESP"
        _DNI.Nacion = "ESPAÑA"
        _DNI.CodigoPaisConfianza = 100
        ' When the front image was recognised as side B, the image paths and side types are
        ' swapped. This happens only in two-side mode and when a reverse path exists.
        If _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraB And ProcesarUnaSolaCara = False AndAlso Not String.IsNullOrEmpty(_DNI.RutaImagenReverso) Then
            _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraA
            _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.DNICaraB
            Dim Rut As String = _DNI.RutaImagenAnverso
            _DNI.RutaImagenAnverso = _DNI.RutaImagenReverso
            _DNI.RutaImagenReverso = Rut
            _DNI.CarasAlternadas = True
        ElseIf (_DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraB AndAlso _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PasaporteCaraA AndAlso String.IsNullOrEmpty(_DNI.RutaImagenReverso)) And ProcesarUnaSolaCara = False Then
            _DNI.CarasAlternadas = True
        End If
        ' Both support-number scores must be set before DecidirEntreNumeroSoporteConfianza
        ' compares them.
        AsignarNumeroSoporteConfianza()
        AsignarNumeroSoporteConfianzaCaraA()
        DecidirEntreNumeroSoporteConfianza()

    End Function

    ''' <summary>
    ''' Only the document number is decided, along with the fixed country.
    ''' </summary>
    Public Function TomaDecisionesSoloNumeroDocumento() As Resultado
        TomaDecisionesSoloNumeroDocumento = New Resultado
        TomaDecisionesSoloNumeroDocumento.Codigo = EResultado.Correcto
        On Error Resume Next
        DecidirEntreNumerosDNI()
        _DNI.CodigoPais = "ESP"
        _DNI.Nacion = "ESPAÑA"
        _DNI.CodigoPaisConfianza = 100
    End Function

    ''' <summary>
    ''' Decide entre el número de DNI leido en la cara A y el leido en la zona MRZ.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DecidirEntreNumerosDNI()
        Dim ResultadoNumeroA As Boolean = False
        Dim ResultadoNumeroOCRB As Boolean = False
        Dim NumeroCorregidoOCRB As String
        Dim NumeroCorregidoCaraA As String
        ' An existing number with confidence above 90 is kept as is. At exactly 90 it is
        ' re-decided only when both the OCR-B and the front readings pass ComprobarNumDoc. Below
        ' 90 it is always re-decided.
        If Not String.IsNullOrEmpty(_DNI.NumeroDocumento) Then
            If _DNI.NumeroDocumentoConfianza > 90 Then
                Exit Sub
            ElseIf _DNI.NumeroDocumentoConfianza = 90 Then
                ResultadoNumeroOCRB = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, _DNI.NumerDocumentoOCRB, "")
                ResultadoNumeroA = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, _DNI.NumerDocumentoCaraA, "")
                If ResultadoNumeroA = False OrElse ResultadoNumeroOCRB = False Then
                    Exit Sub
                End If
            End If
        End If
        If Not (String.IsNullOrEmpty(_DNI.NumerDocumentoOCRB) And String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA)) Then
            ResultadoNumeroOCRB = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, _DNI.NumerDocumentoOCRB, "")
            ResultadoNumeroA = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, _DNI.NumerDocumentoCaraA, "")
            If _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoOCRB And ResultadoNumeroOCRB = True Then
                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                _DNI.NumeroDocumentoConfianza = 100
                Exit Sub
            ElseIf ResultadoNumeroA = True And ResultadoNumeroOCRB = True Then
                ' Both readings are valid but differ. OCR-B wins when its check digit matches or
                ' when the front reading is not 9 characters long. Otherwise the front number is
                ' taken at 75.
                If DigitoControlNumeroDNICorrecto() = True OrElse _DNI.NumerDocumentoCaraA.Length <> 9 Then
                    _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                    _DNI.NumeroDocumentoConfianza = 100
                Else
                    _DNI.NumeroDocumento = _DNI.NumerDocumentoCaraA
                    _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoOCRB
                    _DNI.NumeroDocumentoConfianza = 75
                End If
                Exit Sub
            ElseIf ResultadoNumeroOCRB = True Then
                'Comenzamos con el caso sencillo.
                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                If DigitoControlNumeroDNICorrecto() Then
                    _DNI.NumeroDocumentoConfianza = 100
                Else
                    _DNI.NumeroDocumentoConfianza = 90
                End If
                Exit Sub
            ElseIf ResultadoNumeroA = True Then
                'quizas haya que hacerle alguna comprobación al caraA, pero en principio lo damos por bueno.
                _DNI.NumeroDocumento = _DNI.NumerDocumentoCaraA
                _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoOCRB
                If ProcesarUnaSolaCara = True Then
                    _DNI.NumeroDocumentoConfianza = 90
                Else
                    _DNI.NumeroDocumentoConfianza = 50
                End If
                Exit Sub
            End If
            ' From here on, neither raw reading passed ComprobarNumDoc. The corrected forms are
            ' retried in order, and the first one that validates ends the method.
            NumeroCorregidoOCRB = ModBasNIF.RecalcularLetraNIF(_DNI.NumerDocumentoOCRB)
            NumeroCorregidoCaraA = ModBasNIF.RecalcularLetraNIF(_DNI.NumerDocumentoCaraA)
            If Not String.IsNullOrEmpty(_DNI.NumerDocumentoOCRB) Then
                ResultadoNumeroOCRB = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, NumeroCorregidoOCRB, "")
                If ResultadoNumeroOCRB = True Then
                    _DNI.NumerDocumentoOCRB = NumeroCorregidoOCRB
                    _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                    If DigitoControlNumeroDNICorrecto() Then
                        _DNI.NumeroDocumentoConfianza = 90
                    Else
                        _DNI.NumeroDocumentoConfianza = 50
                    End If
                    Exit Sub
                Else
                    ' A trailing H is retried as M. Replace changes every H in the string, not
                    ' only the last character. The same holds for the U, N and H to W retry below.
                    If _DNI.NumerDocumentoOCRB.EndsWith("H") Then
                        NumeroCorregidoOCRB = _DNI.NumerDocumentoOCRB.Replace("H", "M")
                        ResultadoNumeroOCRB = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, NumeroCorregidoOCRB, "")
                        If ResultadoNumeroOCRB = True Then
                            _DNI.NumerDocumentoOCRB = NumeroCorregidoOCRB
                            _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                            If DigitoControlNumeroDNICorrecto() Then
                                _DNI.NumeroDocumentoConfianza = 90
                            Else
                                _DNI.NumeroDocumentoConfianza = 50
                            End If
                            Exit Sub
                        End If
                    End If

                    If _DNI.NumerDocumentoOCRB.EndsWith("U") OrElse _DNI.NumerDocumentoOCRB.EndsWith("N") OrElse _DNI.NumerDocumentoOCRB.EndsWith("H") Then
                        NumeroCorregidoOCRB = _DNI.NumerDocumentoOCRB.Replace("U", "W")
                        NumeroCorregidoOCRB = NumeroCorregidoOCRB.Replace("N", "W")
                        NumeroCorregidoOCRB = NumeroCorregidoOCRB.Replace("H", "W")
                        ResultadoNumeroOCRB = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, NumeroCorregidoOCRB, "")
                        If ResultadoNumeroOCRB = True Then
                            _DNI.NumerDocumentoOCRB = NumeroCorregidoOCRB
                            _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                            If DigitoControlNumeroDNICorrecto() Then
                                _DNI.NumeroDocumentoConfianza = 90
                            Else
                                _DNI.NumeroDocumentoConfianza = 50
                            End If

                            Exit Sub
                        End If
                    End If

                End If
            Else
                ' This branch runs only when the OCR-B reading is empty, so the front reading
                ' alone decides. It scores 85 for a single side and 75 otherwise.
                ResultadoNumeroA = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, NumeroCorregidoCaraA, "")
                If ResultadoNumeroA = True Then
                    'dejamos parte de la confianza para el procesamiento a partir de la cara A.
                    If ProcesarUnaSolaCara = True Then
                        _DNI.NumeroDocumentoConfianza = 85
                    Else
                        _DNI.NumeroDocumentoConfianza = 75
                    End If
                    _DNI.NumeroDocumento = NumeroCorregidoCaraA
                    Exit Sub
                Else
                    'hacemos que si son 20 pues damos ese número y una confianza menor.
                    If _DNI.NumerDocumentoCaraA.Length > 8 AndAlso EsCadenaSoloNumeros(_DNI.NumerDocumentoCaraA.Substring(0, 9)) Then
                        NumeroCorregidoCaraA = _DNI.NumerDocumentoCaraA.Substring(0, 8) & "W"
                        ResultadoNumeroA = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, NumeroCorregidoCaraA, "")
                        If ResultadoNumeroA = True Then
                            'comprobamos que es un número de DNI, si lo es lo damos como bueno pero con una confianza menor, si no lo es, se prueba con el DNI 2030.
                            _DNI.NumeroDocumento = NumeroCorregidoCaraA
                            _DNI.NumeroDocumentoConfianza = 85
                            Exit Sub
                        Else
                            NumeroCorregidoCaraA = ArreglarPosibleNumero(_DNI.NumerDocumentoCaraA.Substring(0, 8)) & ArreglarPosibleLetras(_DNI.NumerDocumentoCaraA.Substring(8, 1))
                            ResultadoNumeroA = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, NumeroCorregidoCaraA, "")
                            If ResultadoNumeroA = True Then
                                _DNI.NumeroDocumento = NumeroCorregidoCaraA
                                _DNI.NumeroDocumentoConfianza = 85
                                Exit Sub
                            End If
                        End If
                    ElseIf _DNI.NumerDocumentoCaraA.Length >= 9 Then
                        ' El numero tiene probablemente 9 numeros, si hay que intentar arreglarlo
                        NumeroCorregidoCaraA = ArreglarPosibleNumero(_DNI.NumerDocumentoCaraA.Substring(0, 8)) & ArreglarPosibleLetras(_DNI.NumerDocumentoCaraA.Substring(8, 1))
                        ResultadoNumeroA = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, NumeroCorregidoCaraA, "")
                        If ResultadoNumeroA = True Then
                            _DNI.NumeroDocumento = NumeroCorregidoCaraA
                            _DNI.NumeroDocumentoConfianza = 85

                            Exit Sub
                        Else
                            _DNI.NumeroDocumento = NumeroCorregidoCaraA
                            _DNI.NumeroDocumentoConfianza = 0
                            Exit Sub
                        End If
                    Else
                        'Bueno, puede que sea un DNI 2030, y hay que tratarlo como tal, no nos a molestaremos en hacer esto en el proyecto Core, sino que esta comprobación la realizaré en el proyecto eDniDesktopClient

                        _DNI.NumeroDocumento = _DNI.NumerDocumentoCaraA
                        ' The front reading is shorter than 9 characters and is kept unchanged at
                        ' 0. There is no Exit Sub here, so execution continues to the checks
                        ' below.
                        _DNI.NumeroDocumentoConfianza = 0
                    End If
                End If
            End If
            ' This point is reached only when no correction above validated. A non-empty front
            ' reading is checked again in its corrected form and scores 50 if valid. With an empty
            ' front reading, the corrected OCR-B value is kept at 0.
            If Not String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then
                ResultadoNumeroA = ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI, NumeroCorregidoCaraA, "")
                If ResultadoNumeroA = True Then
                    _DNI.NumeroDocumento = NumeroCorregidoCaraA
                    _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoOCRB
                    _DNI.NumeroDocumentoConfianza = 50
                    Exit Sub
                End If
            Else
                _DNI.NumeroDocumento = NumeroCorregidoOCRB
                _DNI.NumeroDocumentoConfianza = 0
                Exit Sub
            End If
            ' si llegé hasta aqui es por que no saque nada claro de los numeros de DNI.
            If NumeroCorregidoOCRB.Length = 9 And NumeroCorregidoCaraA.Length <> 9 AndAlso IsNumeric(NumeroCorregidoOCRB.Substring(0, 8)) Then
                NumeroCorregidoOCRB = NumeroCorregidoOCRB.Substring(0, 8) & ModBasNIF.CalcularLetraNif(NumeroCorregidoOCRB.Substring(0, 8))
                _DNI.NumeroDocumento = NumeroCorregidoOCRB
                _DNI.NumeroDocumentoConfianza = 0
                Exit Sub
            ElseIf NumeroCorregidoCaraA.Length = 9 And NumeroCorregidoOCRB.Length <> 9 AndAlso IsNumeric(NumeroCorregidoCaraA.Substring(0, 8)) Then
                NumeroCorregidoCaraA = NumeroCorregidoCaraA.Substring(0, 8) & ModBasNIF.CalcularLetraNif(NumeroCorregidoCaraA.Substring(0, 8))
                _DNI.NumeroDocumento = NumeroCorregidoCaraA
                If ProcesarUnaSolaCara = True Then
                    _DNI.NumeroDocumentoConfianza = 85
                Else
                    _DNI.NumeroDocumentoConfianza = 0
                End If
                Exit Sub
            ElseIf NumeroCorregidoOCRB.Length > NumeroCorregidoCaraA.Length AndAlso IsNumeric(NumeroCorregidoOCRB.Substring(0, 2)) Then
                _DNI.NumeroDocumento = NumeroCorregidoOCRB
                _DNI.NumeroDocumentoConfianza = 0
                Exit Sub
            Else
                ' Substring(0, 1) needs at least one character in the corrected front number.
                If IsNumeric(NumeroCorregidoCaraA.Substring(0, 1)) Then
                    _DNI.NumeroDocumento = NumeroCorregidoCaraA
                    _DNI.NumeroDocumentoConfianza = 0
                    Exit Sub
                Else
                    If Not String.IsNullOrEmpty(_DNI.NumerDocumentoOCRB) Then
                        _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                    End If
                    _DNI.NumeroDocumentoConfianza = 0
                    Exit Sub
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Devuelve Verdadero o falso que corresponde con el cálculo del dígito de control en el número de DNI.
    ''' </summary>
    ''' <returns>True o False comprobando si el cálculo del Dígito de Control leido en la zona OCR-B es correcto o incorrecto con respecto al número de
    ''' DNI leido en la zona MRZ</returns>
    ''' <remarks></remarks>
    Public Function DigitoControlNumeroDNICorrecto() As Boolean
        ' Returns False when the OCR-B check digit is empty or not numeric.
        Dim CheckCorrect As Boolean = False
        If Not String.IsNullOrEmpty(_DNI.DigitoControl1NumDocOCRB) Then
            If IsNumeric(_DNI.DigitoControl1NumDocOCRB) Then
                Dim digitoControl = ModTomaDecisionesGeneral.CalcularDigitoControlCampoOCRB(_DNI.NumerDocumentoOCRB)
                If digitoControl = _DNI.DigitoControl1NumDocOCRB Then
                    CheckCorrect = True
                End If
            End If
        End If
        Return CheckCorrect
    End Function
    ''' <summary>
    ''' Decide en base a la confianza si se toma el campo Localidad leido en la cara A
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AsignarLocalidadConfianza()
        'Iniciamos la confianza de la localidad en función de las veces que a salido esa localidad en el documento.
        If Not String.IsNullOrEmpty(_DNI.Localidad) Then
            _DNI.Localidad = QuitarAcentosLeidosOCR(_DNI.Localidad)
            _DNI.Localidad = ArreglarQporO(_DNI.Localidad)
            _DNI.Localidad = ArreglarDoblesEspacios(_DNI.Localidad)
            ' Spaces are collapsed first, so the spacing check sees single spaces. ArreglarSilabas
            ' runs on the text after spaces are removed.
            If EsDomiclioPadresLeidoConEspacios(_DNI.Localidad) = True Then
                _DNI.Localidad = _DNI.Localidad.Replace(" ", "")
            End If
            _DNI.Localidad = ArreglarSilabas(_DNI.Localidad)
            _DNI.LocalidadConfianza = DecidirLocalidadNacimiento(_DNI.Localidad)
        Else
            _DNI.LocalidadConfianza = 0
        End If
    End Sub
    ''' <summary>
    ''' Decide en base a la confianza si se toma el campo Lugar de Nacimiento leido en la cara A
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AsignarLugarNacimientoConfianza()
        'Iniciamos la confianza de la localidad en función de las veces que a salido esa localidad en el documento.
        If Not String.IsNullOrEmpty(_DNI.LugarNacimiento) Then
            _DNI.LugarNacimiento = QuitarAcentosLeidosOCR(_DNI.LugarNacimiento)
            _DNI.LugarNacimiento = ArreglarQporO(_DNI.LugarNacimiento)
            _DNI.LugarNacimiento = ArreglarDoblesEspacios(_DNI.LugarNacimiento)
            If EsDomiclioPadresLeidoConEspacios(_DNI.LugarNacimiento) = True Then
                _DNI.LugarNacimiento = _DNI.LugarNacimiento.Replace(" ", "")
            End If
            _DNI.LugarNacimiento = ArreglarSilabas(_DNI.LugarNacimiento)
            _DNI.LugarNacimientoConfianza = DecidirLocalidadNacimiento(_DNI.LugarNacimiento)
        Else
            _DNI.LugarNacimientoConfianza = 0
        End If
    End Sub

    ''' <summary>
    ''' Decide en base a la confianza si se toma el campo Provincia de Nacimiento leido en la cara A
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AsignarProvNacimientoConfianza()
        If Not String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) Then

            _DNI.ProvinciaNacimiento = QuitarAcentosLeidosOCR(_DNI.ProvinciaNacimiento)
            _DNI.ProvinciaNacimiento = ArreglarQporO(_DNI.ProvinciaNacimiento)
            _DNI.ProvinciaNacimiento = ArreglarSilabas(_DNI.ProvinciaNacimiento)
            _DNI.ProvinciaNacimiento = ArreglarDoblesEspacios(_DNI.ProvinciaNacimiento)
            ' LugarNacimiento may be Nothing, so it is replaced by an empty string before being
            ' passed to DecidirProvinciaNacimiento.
            If IsNothing(_DNI.LugarNacimiento) Then
                _DNI.LugarNacimiento = ""
            End If
            _DNI.ProvinciaNacimientoConfianza = DecidirProvinciaNacimiento(_DNI.ProvinciaNacimiento, _DNI.LugarNacimiento, _DNI.LugarNacimientoConfianza)
        Else
            _DNI.ProvinciaNacimientoConfianza = 0
        End If
    End Sub

    ''' <summary>
    ''' Decide en base a la confianza si se toma el campo Provincia de emisión leido en la cara A
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AsignarProvinciaConfianza()
        If Not String.IsNullOrEmpty(_DNI.Provincia) Then
            _DNI.Provincia = ArreglarQporO(_DNI.Provincia)
            _DNI.Provincia = QuitarAcentosLeidosOCR(_DNI.Provincia)
            _DNI.Provincia = ArreglarSilabas(_DNI.Provincia)
            _DNI.Provincia = ArreglarDoblesEspacios(_DNI.Provincia)
        End If
        ' Nothing is replaced by an empty string before being passed on. This method scores the
        ' province even when it is empty, unlike the other place methods, which set 0.
        If IsNothing(_DNI.Localidad) Then
            _DNI.Localidad = ""
        End If
        _DNI.ProvinciaConfianza = DecidirProvinciaNacimiento(_DNI.Provincia, _DNI.Localidad, _DNI.LocalidadConfianza)
    End Sub

    ''' <summary>
    ''' Si el lugar de nacimiento o la provincia de lugar de nacimiento alguno ha leido españa pues quiere decir que el documento no es español es extranjero
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AsignarNacidoExtranjero()
        ' Only ProvinciaNacimientoEsUnPais is reset here. ProvinciaEsUnPais keeps any True value
        ' it already had.
        _DNI.ProvinciaNacimientoEsUnPais = False

        ' A confidence of exactly 97 from DecidirLocalidadNacimiento or DecidirProvinciaNacimiento
        ' means the place read is a country. It is promoted to 100 and the matching flag is set.
        ' This step must run after the four Asignar calls that produce those values.
        If _DNI.LugarNacimientoConfianza = 97 Then
            _DNI.LugarNacimientoConfianza = 100
            _DNI.ProvinciaNacimientoEsUnPais = True
        End If

        If _DNI.ProvinciaNacimientoConfianza = 97 Then
            _DNI.ProvinciaNacimientoConfianza = 100
            _DNI.ProvinciaNacimientoEsUnPais = True
        End If

        If _DNI.ProvinciaConfianza = 97 Then
            _DNI.ProvinciaConfianza = 100
            _DNI.ProvinciaEsUnPais = True
        End If

        If _DNI.LocalidadConfianza = 97 Then
            _DNI.LocalidadConfianza = 100
            _DNI.ProvinciaEsUnPais = True
        End If
    End Sub

    ''' <summary>
    ''' Asigna una confianza al campo Nombre de Padres
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AsignarNombresPadresConfianza()
        ' Iniciamos la confianza del DNI en función de los campos leidos de esos nombre.
        If Not String.IsNullOrEmpty(_DNI.NombrePadres) Then

            ' IndexOf > 0 requires the separator after the first character. A name that starts
            ' with the separator does not count.
            If _DNI.NombrePadres.IndexOf(" / ") > 0 Or _DNI.NombrePadres.IndexOf(" Y ") > 0 Then
                _DNI.NombrePadresConfianza = 90 'Si contiene el string  separados por U o / o Y una confianza alta.
            ElseIf _DNI.NombrePadres.IndexOf(" ") > 0 Then
                _DNI.NombrePadresConfianza = 25
                _DNI.NombrePadres = _DNI.NombrePadres.Replace(" U ", " Y ") 'Si el separador es una Y o una U, le dejamos en Y.
            Else
                ' A single word found in the names dictionary returns at 80 and skips
                ' CorregirNombresPadres.
                If Diccionarios.NombresPropios.ExisteClave(_DNI.NombrePadres) = True Then
                    _DNI.NombrePadresConfianza = 80
                    Exit Sub
                Else
                    _DNI.NombrePadres = SepararNombresPadres(_DNI.NombrePadres)
                    _DNI.NombrePadresConfianza = 0
                End If
            End If
            _DNI.NombrePadres = CorregirNombresPadres(_DNI.NombrePadres, _DNI.NombrePadresConfianza)
            ' Two or more slashes after correction lower the confidence to 50, whatever was set
            ' above.
            Dim Posicion As Integer = _DNI.NombrePadres.IndexOf("/")
            If Posicion > 0 Then
                Posicion = _DNI.NombrePadres.IndexOf("/", Posicion + 1)
                If Posicion > 0 Then
                    _DNI.NombrePadresConfianza = 50
                    Exit Sub
                End If
            End If
        Else
            _DNI.NombrePadresConfianza = 0
        End If
    End Sub


    ''' <summary>
    ''' En el caso de que exista dirección la procesa para averiguar si existe el tipo de vía, si hay numero de portal puerta etc
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AsignarDomicilioConfianza()
        ' An empty address leaves DomicilioConfianza unchanged.
        If Not String.IsNullOrEmpty(_DNI.Domicilio) Then
            Dim DirToma As New Class_Direccion(_DNI.Domicilio)
            DirToma.CorregirDirección()
            _DNI.Domicilio = DirToma.DireccionCorregida
            _DNI.DomicilioConfianza = DirToma.IndiceConfianza
            DirToma = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Indica si el Digito de Control del Numero de Soporte existente en el fichero mediante OCR es correcto
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks>Dígito de Control Correcto</remarks>
    Public Function DigitoControlNumeroSoporteCorrecto() As Boolean
        Dim CheckCorrect As Boolean = False
        If Not String.IsNullOrEmpty(_DNI.DigitoControl1NumDocOCRB) Then
            ' The support number is compared against the same DigitoControl1NumDocOCRB field that
            ' DigitoControlNumeroDNICorrecto uses for the document number.
            If IsNumeric(_DNI.DigitoControl1NumDocOCRB) Then
                Dim digitoControl As Double = ModTomaDecisionesGeneral.CalcularDigitoControlCampoOCRB(_DNI.NumeroSoporte)

                If (digitoControl = _DNI.DigitoControl1NumDocOCRB) Then
                    CheckCorrect = True
                End If

            End If
        End If
        Return CheckCorrect
    End Function


    ''' <summary>
    ''' Comprueba si es Coherente el Numero de soporte creado en la Cara A con el leido por OCR y si alguno es coherente, asignará el que es coherente
    ''' </summary>
    ''' <remarks>Nivel de Confianza asignado de Nivel 90 a los números leidos coherentes en la cara A y en la zona OCR, comprueba también el Digito de Control</remarks>
    Public Sub AsignarNumeroSoporteConfianza()
        'comprobar si el numero de soporte leido en la cara a, tiene 9 caracteres
        If String.IsNullOrEmpty(_DNI.NumeroSoporte) Then
            _DNI.NumeroSoporteConfianza = 0
            Exit Sub
        Else
            If DigitoControlNumeroSoporteCorrecto() Then
                If _DNI.NumeroSoporte.Length = 9 Then
                    ' The expected layout is three letters followed by six digits, for example
                    ' ABC123456. A correct check digit with a wrong layout is repaired, then
                    ' scored 90 if the digit still matches and 50 if not.
                    If Not EsCadenaSoloLetras(_DNI.NumeroSoporte.Substring(0, 3)) OrElse Not EsCadenaSoloNumeros(_DNI.NumeroSoporte.Substring(3, 6)) Then
                        Dim numeroSoporteLeido = _DNI.NumeroSoporte
                        _DNI.NumeroSoporte = ArreglarPosibleLetras(_DNI.NumeroSoporte.Substring(0, 3)) & ArreglarPosibleNumero(_DNI.NumeroSoporte.Substring(3, 6))
                        ' DigitoControlNumeroSoporteCorrecto reads _DNI.NumeroSoporte, so the
                        ' repaired value must be assigned before this recheck.
                        If DigitoControlNumeroSoporteCorrecto() Then
                            _DNI.NumeroSoporteConfianza = 90
                        Else
                            _DNI.NumeroSoporteConfianza = 50
                        End If

                        Exit Sub
                    End If
                End If
                _DNI.NumeroSoporteConfianza = 100
            Else
                If _DNI.NumeroSoporte.Length = 9 Then
                    Dim numeroSoporteLeido = _DNI.NumeroSoporte
                    _DNI.NumeroSoporte = ArreglarPosibleLetras(_DNI.NumeroSoporte.Substring(0, 3)) & ArreglarPosibleNumero(_DNI.NumeroSoporte.Substring(3, 6))
                    If DigitoControlNumeroSoporteCorrecto() Then
                        _DNI.NumeroSoporteConfianza = 90
                    Else
                        _DNI.NumeroSoporteConfianza = 50
                    End If
                Else
                    _DNI.NumeroSoporteConfianza = 0
                End If
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Realiza las tomas de decisiones de seleccion de confianza para el caso de un eDNI3.0, en este caso solo se comprueban la localidad, 
    ''' la provincia, el lugar de nacimiento y los nombres de los padres.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TomaDecisionesSoloDatoseDni30() As Resultado

        ' The same order rules as in TomaDecisiones apply. The country step must come after the
        ' four place scores.
        TomaDecisionesSoloDatoseDni30 = New Resultado
        TomaDecisionesSoloDatoseDni30.Codigo = EResultado.Correcto
        On Error Resume Next
        AsignarLocalidadConfianza()
        AsignarLugarNacimientoConfianza()
        AsignarProvNacimientoConfianza()
        AsignarProvinciaConfianza()
        AsignarNacidoExtranjero()
        AsignarNombresPadresConfianza()

    End Function

    ''' <summary>
    ''' Devuelve una confianza para el Número de soporte Cara A comprobando si tiene el formato correcto de los DNI actuales.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AsignarNumeroSoporteConfianzaCaraA()
        ' Only a value exactly 9 characters long is scored. Anything else gets 0 and is kept.
        If String.IsNullOrEmpty(_DNI.NumeroSoporteCaraA) OrElse _DNI.NumeroSoporteCaraA.Length <> 9 Then
            _DNI.NumeroSoporteCaraAConfianza = 0
        Else
            ' Replace turns every < in the whole number into A, not only in the first three
            ' characters. The value then falls through to be rebuilt below.
            If _DNI.NumeroSoporteCaraA.Substring(0, 3).Contains("<") Then
                _DNI.NumeroSoporteCaraA = _DNI.NumeroSoporteCaraA.Replace("<", "A")
            ElseIf EsCadenaNumeroSoportePorFormatoeDNI30(_DNI.NumeroSoporteCaraA) AndAlso _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI30 Then
                _DNI.NumeroSoporteCaraAConfianza = 90
                Exit Sub
            ElseIf EsCadenaNumeroSoportePorFormatoeDNI20(_DNI.NumeroSoporteCaraA) AndAlso _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI Then
                _DNI.NumeroSoporteCaraAConfianza = 90
                Exit Sub
            End If

            Dim NumeroSoporte As String
            If _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI Then
                NumeroSoporte = "A"
            ElseIf _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI30 Then
                NumeroSoporte = "B"
            Else
                ' For eDNI the first character is forced to A, for eDNI30 to B. Other document
                ' types keep the first character as read.
                NumeroSoporte = _DNI.NumeroSoporteCaraA.Substring(0, 1)
            End If
            NumeroSoporte = NumeroSoporte & ArreglarPosibleLetras(_DNI.NumeroSoporteCaraA.Substring(1, 2)) & ArreglarPosibleNumero(_DNI.NumeroSoporteCaraA.Substring(3, 6))

            If EsCadenaNumeroSoportePorFormato(_DNI.NumeroSoporteCaraA) Then
                _DNI.NumeroSoporteCaraAConfianza = 75
            Else
                _DNI.NumeroSoporteCaraAConfianza = 55
            End If
            _DNI.NumeroSoporteCaraA = NumeroSoporte
        End If

    End Sub

    ''' <summary>
    ''' Realiza una decisión entre la confianza daba por el número de soporte de la zona OCR y la leida en la cara A.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DecidirEntreNumeroSoporteConfianza()
        ' Nothing happens unless a front support number exists. An OCR-B number on its own is left
        ' as AsignarNumeroSoporteConfianza scored it.
        If Not String.IsNullOrEmpty(_DNI.NumeroSoporteCaraA) OrElse Not String.IsNullOrEmpty(_DNI.NumeroSoporte) Then
            If Not String.IsNullOrEmpty(_DNI.NumeroSoporteCaraA) Then
                If String.IsNullOrEmpty(_DNI.NumeroSoporte) Then
                    _DNI.NumeroSoporte = _DNI.NumeroSoporteCaraA
                    _DNI.NumeroSoporteConfianza = _DNI.NumeroSoporteCaraAConfianza
                    Exit Sub
                Else
                    If _DNI.NumeroSoporteCaraA = _DNI.NumeroSoporte Then
                        ' When both readings agree, only a confidence of 95 is raised. Any other
                        ' confidence is kept.
                        If _DNI.NumeroSoporteConfianza = 95 Then
                            _DNI.NumeroSoporteConfianza = 100
                        End If
                        Exit Sub
                    End If
                    ' On equal confidence the front value wins. When the front confidence is
                    ' lower, the OCR-B value and its confidence stay.
                    If _DNI.NumeroSoporteCaraAConfianza >= _DNI.NumeroSoporteConfianza Then
                        _DNI.NumeroSoporte = _DNI.NumeroSoporteCaraA
                        _DNI.NumeroSoporteConfianza = _DNI.NumeroSoporteCaraAConfianza
                        Exit Sub
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each OCR-B name field is emptied right after its decision, so only the decided names remain.
    ''' This pass sets neither the document number nor the country.
    ''' </summary>
    Public Function TomaDecisioneseDNI2030CaraAPrimeraPasada() As Resultado
        TomaDecisioneseDNI2030CaraAPrimeraPasada = New Resultado
        TomaDecisioneseDNI2030CaraAPrimeraPasada.Codigo = EResultado.Correcto
        On Error Resume Next
        DecidirNombrePropio(_DNI)
        _DNI.NombrePropioCaraOCRB = String.Empty
        DecidirApellidoPrimero(_DNI)
        _DNI.NombreApellidoPrimeroOCRB = String.Empty
        DecidirApellidoSegundo(_DNI)
        _DNI.NombreApellidoSegundoOCRB = String.Empty
        DecidirSexo(_DNI)
        DecidirFechaExpedYCaducidad(_DNI)
        DecidirEntreFechasNacimiento(_DNI)
        If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso IsDate(_DNI.FechaCaducidad) AndAlso Not String.IsNullOrEmpty(_DNI.FechaNacimiento) AndAlso IsDate(_DNI.FechaNacimiento) Then
            If _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI OrElse _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI30 OrElse String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
                'Comprobando fecha de expedición y la sacamos de la fecha caducidad y la fecha de nacimiento
                If _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI30 Then
                    ArreglarFechaExpConCaducidadyNacimientoedni30(_DNI)
                Else
                    ArreglarFechaExpConCaducidadyNacimiento(_DNI)
                End If
            End If

        End If
        LimpiarFechasNoValidas(_DNI)
    End Function

    Public Function TomaDecisionesSoloAeDNI2030() As Resultado
        TomaDecisionesSoloAeDNI2030 = New Resultado
        TomaDecisionesSoloAeDNI2030.Codigo = EResultado.Correcto
        On Error Resume Next
        DecidirNombrePropio(_DNI)
        _DNI.NombrePropioCaraOCRB = String.Empty
        DecidirApellidoPrimero(_DNI)
        _DNI.NombreApellidoPrimeroOCRB = String.Empty
        DecidirApellidoSegundo(_DNI)
        _DNI.NombreApellidoSegundoOCRB = String.Empty
        DecidirSexo(_DNI)
        ' In the front-only path, a name confidence of exactly 25 is raised to 55.
        If _DNI.NombrePropioConfianza = 25 Then
            _DNI.NombrePropioConfianza = 55
        End If
        If _DNI.NombreApellidoPrimeroConfianza = 25 Then
            _DNI.NombreApellidoPrimeroConfianza = 55
        End If
        If _DNI.NombreApellidoSegundoConfianza = 25 Then
            _DNI.NombreApellidoSegundoConfianza = 55
        End If
        DecidirFechaExpedYCaducidad(_DNI)
        DecidirEntreFechasNacimiento(_DNI)
        DecidirEntreNumerosDNI()
        If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso IsDate(_DNI.FechaCaducidad) AndAlso Not String.IsNullOrEmpty(_DNI.FechaNacimiento) AndAlso IsDate(_DNI.FechaNacimiento) Then
            If _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI OrElse _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI30 OrElse String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
                'Comprobando fecha de expedición y la sacamos de la fecha caducidad y la fecha de nacimiento
                If _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI30 Then
                    ArreglarFechaExpConCaducidadyNacimientoedni30(_DNI)
                Else
                    ArreglarFechaExpConCaducidadyNacimiento(_DNI)
                End If
            End If

        End If
        LimpiarFechasNoValidas(_DNI)
        _DNI.CodigoPais = "ESP"
        _DNI.Nacion = "ESPAÑA"
        _DNI.CodigoPaisConfianza = 100
        ' The support number is copied from the front side with whatever confidence that side
        ' already holds. AsignarNumeroSoporteConfianzaCaraA is not called in this method.
        _DNI.NumeroSoporteConfianza = _DNI.NumeroSoporteCaraAConfianza
        _DNI.NumeroSoporte = _DNI.NumeroSoporteCaraA
    End Function

    ''' <summary>
    ''' No expedition date is derived here. The dates go straight to LimpiarFechasNoValidas.
    ''' </summary>
    Public Function TomaDecisioneseDNI40CaraAPrimeraPasada() As Resultado
        TomaDecisioneseDNI40CaraAPrimeraPasada = New Resultado
        TomaDecisioneseDNI40CaraAPrimeraPasada.Codigo = EResultado.Correcto
        On Error Resume Next
        DecidirNombrePropio(_DNI)
        _DNI.NombrePropioCaraOCRB = String.Empty
        DecidirApellidoPrimero(_DNI)
        _DNI.NombreApellidoPrimeroOCRB = String.Empty
        DecidirApellidoSegundo(_DNI)
        _DNI.NombreApellidoSegundoOCRB = String.Empty
        DecidirSexo(_DNI)
        DecidirFechaExpedYCaducidad(_DNI)
        DecidirEntreFechasNacimiento(_DNI)
        LimpiarFechasNoValidas(_DNI)
        _DNI.CodigoPais = "ESP"
        _DNI.Nacion = "ESPAÑA"
        _DNI.CodigoPaisConfianza = 100
    End Function

End Class
