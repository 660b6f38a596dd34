' Reconciles the values read from the front face (CaraA) and the OCR-B zone of an identity
' document into final fields and 0–100 confidence scores, all written onto one document object
' held by the class. The constructor stores that object; TomaDecisiones_DocExtranjeros and
' TomaDecisiones are the two entry points, each running a fixed sequence of decision steps that
' read and overwrite the same fields. The steps share state only through that object, so each one
' sees what earlier steps left behind: for example the Ñ and IVI rewrites act on names already
' settled by the Decidir* calls, and LimpiarFechasNoValidas runs only after every date decision.
' Both entry points switch on On Error Resume Next, so a statement that raises an exception is
' skipped and the returned Resultado still reports Correcto.
Option Strict On
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.DigiIdentidad.OMR.Acuses.Constantes

Friend Class Class_ExtranjTomaDecisiones

    ''' <summary>
    ''' Shared working object: every method reads and writes its fields in place and none returns a
    ''' separate document, so the caller sees the decisions on this instance.
    ''' </summary>
    Private Property _DNI As Core.ntnDocumentoIdentidad

    ''' <summary>
    ''' CType throws InvalidCastException unless DNI is a obmezaDocumentoIdentidad or Nothing.
    ''' </summary>
    Public Sub New(ByVal DNI As Object)
        _DNI = CType(DNI, Core.ntnDocumentoIdentidad)
    End Sub
    ''' <summary>
    ''' Decision path that takes the OCR-B number as the document number outright, scores it by its
    ''' check digit, settles sex, names and dates, strips Ñ and rewrites IVI in names for country
    ''' codes other than ESP, and finally scores the support number. Codigo is set once to Correcto
    ''' and nothing later in the method changes it.
    ''' </summary>
    Public Function TomaDecisiones_DocExtranjeros() As Resultado
        TomaDecisiones_DocExtranjeros = New Resultado
        TomaDecisiones_DocExtranjeros.Codigo = EResultado.Correcto
        ' From here on a statement that throws, including a call whose callee does not handle its
        ' own exception, is skipped and execution continues with the next one; for example a name
        ' field that is Nothing makes its Replace call throw, leaving that field unchanged while
        ' the remaining rewrites still run.
        On Error Resume Next

        'Espero que solo cojan el OCRB como numero válido, asi que no comparo con el otro lado.
        _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB


        ' NumeroDocumento has just been copied from NumerDocumentoOCRB, so the check digit is
        ' validated against exactly the stored value. Scoring: 100 when it matches; otherwise 90
        ' for any type other than Extranjero and Desconocido, and 50 for those two, e.g. an
        ' Extranjero document whose digit fails ends at 50.
        If DigitoControlNumeroDNICorrecto() Then
            _DNI.NumeroDocumentoConfianza = 100
        Else

            If _DNI.TipoDeDocumento <> Core.ntnTipoDocumento.Extranjero AndAlso _DNI.TipoDeDocumento <> Core.ntnTipoDocumento.Desconocido Then
                _DNI.NumeroDocumentoConfianza = 90
            Else
                _DNI.NumeroDocumentoConfianza = 50
            End If

        End If

        ' Sex and names are decided before the Ñ and IVI rewrites further down, so those rewrites
        ' act on the chosen values rather than on raw readings.
        DecidirSexo(_DNI)
        DecidirNombrePropio(_DNI)
        DecidirApellidoPrimero(_DNI)
        DecidirApellidoSegundo(_DNI)
        ' Reset before the date steps so that, unless CalcularFechaExpedicionExtranjeros sets it,
        ' the issue date carries no confidence.
        _DNI.FechaExpedicionConfianza = 0
        DecidirEntreFechasCaducidad(_DNI)
        DecidirEntreFechasNacimiento(_DNI)
        ' Runs after the expiry and birth dates are decided, so any use it makes of them sees the
        ' decided values.
        CalcularFechaExpedicionExtranjeros(_DNI)

        _DNI.NombrePadresConfianza = 0
        _DNI.ProvinciaNacimientoEsUnPais = True
        ' Called only after all three date decisions have run, so it checks their final values.
        LimpiarFechasNoValidas(_DNI)

        ' Exact string comparison with the code; for any other code both the main and Bis versions
        ' of every name lose Ñ, e.g. MUÑOZ becomes MUNOZ.
        If _DNI.CodigoPais <> "ESP" Then
            _DNI.NombreApellidoPrimero = _DNI.NombreApellidoPrimero.Replace("Ñ", "N")
            _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis.Replace("Ñ", "N")
            _DNI.NombreApellidoSegundo = _DNI.NombreApellidoSegundo.Replace("Ñ", "N")
            _DNI.NombreApellidoSegundoBis = _DNI.NombreApellidoSegundoBis.Replace("Ñ", "N")
            _DNI.NombrePropio = _DNI.NombrePropio.Replace("Ñ", "N")
            _DNI.NombrePropioBis = _DNI.NombrePropioBis.Replace("Ñ", "N")


            ' For every code except RUS, LTU, UKR and FIN, IVI is replaced by M in both the main
            ' and Bis fields; for those four only the Bis copy is rewritten and the main field
            ' keeps the reading. In both branches the test uses the main field, and the Bis field
            ' follows that same decision.
            If _DNI.CodigoPais <> "RUS" AndAlso _DNI.CodigoPais <> "LTU" AndAlso _DNI.CodigoPais <> "UKR" AndAlso _DNI.CodigoPais <> "FIN" Then

                ' Example: with NombrePropio IVIARIA and EsNombreApellidosExtranjeroconIVI
                ' returning False, the result is MARIA; when it returns True the field is left as
                ' read.
                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombreApellidoPrimero) Then
                    _DNI.NombreApellidoPrimero = _DNI.NombreApellidoPrimero.Replace("IVI", "M")
                    _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis.Replace("IVI", "M")
                End If

                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombreApellidoSegundo) Then
                    _DNI.NombreApellidoSegundo = _DNI.NombreApellidoSegundo.Replace("IVI", "M")
                    _DNI.NombreApellidoSegundoBis = _DNI.NombreApellidoSegundoBis.Replace("IVI", "M")
                End If


                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombrePropio) Then
                    _DNI.NombrePropio = _DNI.NombrePropio.Replace("IVI", "M")
                    _DNI.NombrePropioBis = _DNI.NombrePropioBis.Replace("IVI", "M")
                End If
            Else

                ' Here the main field is never altered, so the original spelling survives
                ' alongside the rewritten Bis copy.
                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombreApellidoPrimero) Then

                    _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis.Replace("IVI", "M")
                End If

                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombreApellidoSegundo) Then

                    _DNI.NombreApellidoSegundoBis = _DNI.NombreApellidoSegundoBis.Replace("IVI", "M")
                End If


                If Not EsNombreApellidosExtranjeroconIVI(_DNI.NombrePropio) Then

                    _DNI.NombrePropioBis = _DNI.NombrePropioBis.Replace("IVI", "M")
                End If

            End If
        End If


        ' Runs last; it uses the same stored check digit as the number decision, but applies it to
        ' NumeroSoporte.
        AsignarNumeroSoporteConfianza()
    End Function

    Public Function TomaDecisiones() As Resultado
        TomaDecisiones = New Resultado
        TomaDecisiones.Codigo = EResultado.Correcto
        On Error Resume Next
        ' Runs first, before any name or date step, and is the only step here that chooses
        ' NumeroDocumento.
        DecidirEntreNumerosNIE()

        'Si hay una sola cara mandamos los nombres de la cara A al Bis, para hacerlo más igual.
        If _DNI.TipoDeDocumento <> Core.ntnTipoDocumento.ePermisoResidencia AndAlso _DNI.TipoDeDocumento <> Core.ntnTipoDocumento.NIEVerde Then
            ' Runs before the name deciders so that DecidirNombrePropio and the surname deciders
            ' receive the split Bis values; ePermisoResidencia and NIEVerde keep their Bis names
            ' exactly as read.
            DividirNombresCaraA()
        End If
        DecidirNombrePropio(_DNI)
        DecidirApellidoPrimero(_DNI)
        DecidirApellidoSegundo(_DNI)
        DecidirSexo(_DNI)

        ' Each helper returns a confidence that is stored directly; the province decision is also
        ' given the locality text.
        _DNI.LocalidadConfianza = DecidirLocalidad(_DNI.Localidad)
        _DNI.ProvinciaConfianza = DecidirProvincia(_DNI.Provincia, _DNI.Localidad)

        'Si es NIE verde no ponemos fecha de expedicion
        If _DNI.TipoDeDocumento = Core.ntnTipoDocumento.NIEVerde Then
            _DNI.FechaExpedicionConfianza = 0
            ' NIEVerde: issue date is left unscored, and the country code is decided before the
            ' birth place, because DecidirPaisNacimimientoEnProvNacPorNombre falls back to
            ' _DNI.Nacion, which DedicirCodigoPaisNacionalidad may fill in.
            DedicirCodigoPaisNacionalidad()
            DecidirPaisNacimimientoEnProvNacPorNombre()
        ElseIf _DNI.TipoDeDocumento = Core.ntnTipoDocumento.NIEAntiguo Then
            'Si es NIE antiguo no ponemos fecha de expedicion
            _DNI.FechaExpedicionConfianza = 0
            ' NIEAntiguo uses the code-versus-nationality decision instead, and no birth-place
            ' decision runs for it.
            DecidirNacionalidadEntreCodigoyNacion()
        Else
            ' Every other type scores the issue date; again nationality comes before the birth
            ' place, since DecidirPaisNacimimientoEnProvNac may copy _DNI.Nacion.
            AsignarFechaExpedicion()
            DedicirCodigoPaisNacionalidad()
            DecidirPaisNacimimientoEnProvNac()
        End If


        DecidirEntreFechasCaducidad(_DNI)
        DecidirEntreFechasNacimiento(_DNI)
        _DNI.NombrePadresConfianza = 0
        _DNI.ProvinciaNacimientoEsUnPais = True

        ' When the front image was detected as side B of an old NIE, processing is not single-face
        ' and a reverse image path exists, the face types are set back to A/B, the two image paths
        ' are exchanged through aux and CarasAlternadas records the swap.
        If _DNI.TipoDeDocumentoAnverso = Core.ntnTipoCarasDocumento.NIEAntiguoCaraB AndAlso Not ProcesarUnaSolaCara _
                AndAlso Not String.IsNullOrEmpty(_DNI.RutaImagenReverso) Then
            Dim aux As String
            _DNI.TipoDeDocumentoAnverso = Core.ntnTipoCarasDocumento.NIEAntiguoCaraA
            _DNI.TipoDeDocumentoReverso = Core.ntnTipoCarasDocumento.NIEAntiguoCaraB
            aux = _DNI.RutaImagenAnverso
            _DNI.RutaImagenAnverso = _DNI.RutaImagenReverso
            _DNI.RutaImagenReverso = aux
            _DNI.CarasAlternadas = True
        End If


        ' Placed after both date decisions so it works on their final values.
        LimpiarFechasNoValidas(_DNI)


        'Corrección de la dirección
        If Not String.IsNullOrEmpty(_DNI.Domicilio) AndAlso _DNI.TipoDeDocumento <> Core.ntnTipoDocumento.NIEVerde Then
            ' Skipped for NIEVerde and for an empty address; otherwise the address and its
            ' confidence are both replaced by what Class_Direccion returns after
            ' CorregirDirección.
            Dim objDireccion As New Class_Direccion(_DNI.Domicilio)
            objDireccion.CorregirDirección()
            _DNI.Domicilio = objDireccion.DireccionCorregida
            _DNI.DomicilioConfianza = objDireccion.IndiceConfianza
            objDireccion = Nothing
        End If

        AsignarNumeroSoporteConfianzaNIE()
    End Function

    ''' <summary>
    ''' Chooses NumeroDocumento from the OCR-B and front readings, each validated by ComprobarNumDoc
    ''' as TR_NIE_Blanco, in this priority: equal and OCR-B valid (100); both valid and equal apart
    ''' from the first character (100); both valid otherwise (OCR-B at 90 if its check digit
    ''' matches, else front at 50); only OCR-B valid (100 or 90); only front valid (90); then
    ''' RecalcularLetraNIF retries. Whenever the front value wins, NumerDocumentoCaraA is
    ''' overwritten with the OCR-B value.
    ''' </summary>
    Public Sub DecidirEntreNumerosNIE()
        Dim NumeroCorrectocaraA As Boolean = False
        Dim NumeroCorrectocaraOCRB As Boolean = False
        Dim SeHaRecalculadoNumeroOCRB As String
        Dim SeHaRecalculadoNumeroCaraA As String

        'Si ninguno nos han devuelto el numero, hemos finalizado, salimos...

        If (String.IsNullOrEmpty(_DNI.NumerDocumentoOCRB) And String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA)) Then Exit Sub

        NumeroCorrectocaraOCRB = ComprobarNumDoc(ModBasNIF.TipoDNIEnum.TR_NIE_Blanco, _DNI.NumerDocumentoOCRB, "")
        NumeroCorrectocaraA = ComprobarNumDoc(ModBasNIF.TipoDNIEnum.TR_NIE_Blanco, _DNI.NumerDocumentoCaraA, "")

        'Damos preferencia si tenemos el numero en la OCRB asi no se pierde el digito de control
        If _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoOCRB And NumeroCorrectocaraOCRB Then
            _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
            _DNI.NumeroDocumentoConfianza = 100
            Exit Sub
        End If

        'Si la primera letra es una E en ambas caras y el resto de los caracteres son numericos en ambas y el resto de los numeros son iguales se coge este sea cual sea la correccion
        If NumeroCorrectocaraA And NumeroCorrectocaraOCRB Then
            ' Substring(1, 8) compares characters two to nine, so values that differ only in the
            ' leading letter still count as a match; it needs at least nine characters, and a
            ' shorter value raises an exception that ends this method.
            If _DNI.NumerDocumentoCaraA.Substring(1, 8) = _DNI.NumerDocumentoOCRB.Substring(1, 8) Then
                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                _DNI.NumeroDocumentoConfianza = 100
                Exit Sub
            End If
        End If

        ' Reached only when both are valid but differ beyond the first character; the OCR-B check
        ' digit decides which one is kept.
        If NumeroCorrectocaraA And NumeroCorrectocaraOCRB Then
            If DigitoControlNumeroDNICorrecto() Then
                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                _DNI.NumeroDocumentoConfianza = 90
            Else
                ' Front value chosen: NumerDocumentoCaraA now holds the OCR-B reading instead of
                ' its own, so after this the two fields have traded contents.
                _DNI.NumeroDocumento = _DNI.NumerDocumentoCaraA
                _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoOCRB
                _DNI.NumeroDocumentoConfianza = 50
            End If
            Exit Sub
        End If

        If NumeroCorrectocaraOCRB Then
            _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
            If DigitoControlNumeroDNICorrecto() Then
                _DNI.NumeroDocumentoConfianza = 100
            Else
                _DNI.NumeroDocumentoConfianza = 90
            End If
            Exit Sub
        End If

        If NumeroCorrectocaraA Then
            _DNI.NumeroDocumento = _DNI.NumerDocumentoCaraA
            _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoOCRB
            _DNI.NumeroDocumentoConfianza = 90
            Exit Sub
        End If
        ' Both recalculated values are computed up front because the branches below and the final
        ' length test use either of them.
        SeHaRecalculadoNumeroOCRB = RecalcularLetraNIF(_DNI.NumerDocumentoOCRB)
        SeHaRecalculadoNumeroCaraA = RecalcularLetraNIF(_DNI.NumerDocumentoCaraA)
        ' With an OCR-B reading, its recalculated form is tried; if valid it replaces
        ' NumerDocumentoOCRB itself, so DigitoControlNumeroDNICorrecto then checks the
        ' recalculated value (90 on match, 50 otherwise). With no OCR-B reading, the recalculated
        ' front value is taken whether valid or not, scored 85 or 0, and NumerDocumentoCaraA
        ' receives the empty OCR-B value.
        If Not String.IsNullOrEmpty(_DNI.NumerDocumentoOCRB) Then

            NumeroCorrectocaraOCRB = ComprobarNumDoc(ModBasNIF.TipoDNIEnum.TR_NIE_Blanco, SeHaRecalculadoNumeroOCRB, "")
            If NumeroCorrectocaraOCRB Then
                _DNI.NumerDocumentoOCRB = SeHaRecalculadoNumeroOCRB
                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                If Me.DigitoControlNumeroDNICorrecto Then
                    _DNI.NumeroDocumentoConfianza = 90
                Else
                    _DNI.NumeroDocumentoConfianza = 50
                End If
                Exit Sub
            End If
        Else
            NumeroCorrectocaraA = ComprobarNumDoc(ModBasNIF.TipoDNIEnum.TR_NIE_Blanco, SeHaRecalculadoNumeroCaraA, "")

            If NumeroCorrectocaraA Then
                _DNI.NumeroDocumentoConfianza = 85
            Else
                _DNI.NumeroDocumentoConfianza = 0
            End If
            _DNI.NumeroDocumento = SeHaRecalculadoNumeroCaraA
            _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoOCRB
            Exit Sub
        End If

        ' Reached only when the OCR-B reading exists but its recalculation failed validation; a
        ' valid recalculated front value wins at 85, and an empty front reading leaves the
        ' recalculated OCR-B value at 0.
        If Not String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then

            NumeroCorrectocaraA = ComprobarNumDoc(ModBasNIF.TipoDNIEnum.TR_NIE_Blanco, SeHaRecalculadoNumeroCaraA, "")
            If NumeroCorrectocaraA Then
                _DNI.NumeroDocumento = SeHaRecalculadoNumeroCaraA
                _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoOCRB
                _DNI.NumeroDocumentoConfianza = 85
                Exit Sub
            End If
        Else
            _DNI.NumeroDocumento = SeHaRecalculadoNumeroOCRB
            _DNI.NumeroDocumentoConfianza = 0
            Exit Sub
        End If

        ' Final tie-break, always at confidence 0: the recalculated value that alone has nine
        ' characters wins, e.g. OCR-B recalculated to nine characters and front to eight gives the
        ' OCR-B one; when both or neither have nine, the raw OCR-B reading is kept.
        If SeHaRecalculadoNumeroOCRB.Length = 9 And Not SeHaRecalculadoNumeroCaraA.Length = 9 Then
            _DNI.NumeroDocumento = SeHaRecalculadoNumeroOCRB
            _DNI.NumeroDocumentoConfianza = 0
        ElseIf SeHaRecalculadoNumeroCaraA.Length = 9 And Not SeHaRecalculadoNumeroOCRB.Length = 9 Then
            _DNI.NumeroDocumento = SeHaRecalculadoNumeroCaraA
            _DNI.NumeroDocumentoConfianza = 0
        Else

            _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
            _DNI.NumeroDocumentoConfianza = 0
        End If
    End Sub

    ''' <summary>
    ''' Compares CalcularDigitoControlCampoOCRB of NumerDocumentoOCRB with the numeric value of
    ''' DigitoControl1NumDocOCRB; returns False when the stored digit is empty or not numeric. It
    ''' always checks the OCR-B number, whichever value ended up in NumeroDocumento.
    ''' </summary>
    Public Function DigitoControlNumeroDNICorrecto() As Boolean
        Dim DigitoControlNumeroCorrecto As Boolean
        DigitoControlNumeroCorrecto = False
        If Not String.IsNullOrEmpty(_DNI.DigitoControl1NumDocOCRB) Then
            If IsNumeric(_DNI.DigitoControl1NumDocOCRB) AndAlso CalcularDigitoControlCampoOCRB(_DNI.NumerDocumentoOCRB) = CDbl(_DNI.DigitoControl1NumDocOCRB) Then
                DigitoControlNumeroCorrecto = True
            End If
        End If
        Return DigitoControlNumeroCorrecto
    End Function

    ''' <summary>
    ''' Splits the front-face full name held in NombrePropioBis into given name and surnames, taking
    ''' the number of given-name words (one to three) from the spaces in NombrePropioCaraOCRB.
    ''' Example: ANA MARIA LOPEZ GARCIA with OCR-B given name ANA MARIA and empty surname fields
    ''' gives ANA MARIA, first surname LOPEZ and, unless EsArticulo accepts LOPEZ, second surname
    ''' GARCIA.
    ''' </summary>
    Public Sub DividirNombresCaraA()
        Dim NombresarrayProcesar() As String = Nothing
        Dim pos As Integer = 0, nuevoNombre As String = "", contSubcadena As Integer = 0
        If Not String.IsNullOrEmpty(_DNI.NombrePropioBis) Then

            NombresarrayProcesar = _DNI.NombrePropioBis.Split(" "c)
            ' A single word leaves the whole method at once, so the article moving and the
            ' ArreglarNombresyApellidosOCRB calls below do not run.
            If NombresarrayProcesar.Length = 1 Then Exit Sub
            If Not String.IsNullOrEmpty(_DNI.NombrePropioCaraOCRB) Then
                pos = _DNI.NombrePropioCaraOCRB.IndexOf(" ")
                ' Only the first two spaces after index 0 are counted, so at most three words
                ' become the given name; contSubcadena marks the first word left for the surnames.
                If pos > 0 Then
                    nuevoNombre = NombresarrayProcesar(0) & " " & NombresarrayProcesar(1)
                    contSubcadena = 2

                    pos = _DNI.NombrePropioCaraOCRB.IndexOf(" ", pos + 1)
                    If pos > 0 Then
                        nuevoNombre = nuevoNombre & " " & NombresarrayProcesar(2).Trim
                        contSubcadena = 3
                    End If
                    _DNI.NombrePropioBis = nuevoNombre.Trim

                Else
                    _DNI.NombrePropioBis = NombresarrayProcesar(0).Trim
                    contSubcadena = 1
                End If
            Else
                _DNI.NombrePropioBis = NombresarrayProcesar(0).Trim
                contSubcadena = 1
            End If

            ' With a second surname already present, all remaining words are appended to the
            ' existing first surname with a separating space.
            If Not String.IsNullOrEmpty(_DNI.NombreApellidoSegundoBis) Then
                For i As Integer = contSubcadena To NombresarrayProcesar.GetUpperBound(0)
                    _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis & " " & NombresarrayProcesar(i).Trim
                Next
            ElseIf NombresarrayProcesar.GetUpperBound(0) > 1 Then
                ' Exactly one word left: it replaces the first surname unless it consists only of
                ' digits.
                If contSubcadena = NombresarrayProcesar.Length - 1 Then

                    If Not EsCadenaSoloNumeros(NombresarrayProcesar(NombresarrayProcesar.GetUpperBound(0)).Trim) Then
                        _DNI.NombreApellidoPrimeroBis = NombresarrayProcesar(NombresarrayProcesar.GetUpperBound(0)).Trim
                    End If
                ElseIf contSubcadena < NombresarrayProcesar.GetUpperBound(0) Then

                    For i As Integer = contSubcadena To NombresarrayProcesar.GetUpperBound(0) - 1
                        _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis & " " & NombresarrayProcesar(i).Trim
                    Next
                    If EsArticulo(_DNI.NombreApellidoPrimeroBis.Trim) Then
                        _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis & " " & NombresarrayProcesar(NombresarrayProcesar.GetUpperBound(0)).Trim
                    Else
                        _DNI.NombreApellidoSegundoBis = NombresarrayProcesar(NombresarrayProcesar.GetUpperBound(0)).Trim
                    End If
                End If
            ElseIf contSubcadena < 2 Then
                _DNI.NombreApellidoPrimeroBis = NombresarrayProcesar(1).Trim
            End If
        End If

        ' Moves short trailing articles from the first surname to the start of the second: the
        ' last word must be three characters or fewer (length minus the last space index at most
        ' 4). Example: LOPEZ DE LA and TORRE, with EsArticulo accepting LA and DE, give DE LA
        ' TORRE and a first surname of LOPEZ with a trailing space.
        If Not String.IsNullOrEmpty(_DNI.NombreApellidoSegundoBis) And Not String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroBis) Then

            pos = _DNI.NombreApellidoPrimeroBis.LastIndexOf(" ")
            If pos > 0 AndAlso _DNI.NombreApellidoPrimeroBis.Length - pos <= 4 Then
                NombresarrayProcesar = _DNI.NombreApellidoPrimeroBis.Split(" "c)
                If EsArticulo(NombresarrayProcesar(NombresarrayProcesar.GetUpperBound(0))) Then

                    _DNI.NombreApellidoSegundoBis = _DNI.NombreApellidoPrimeroBis.Substring(pos, _DNI.NombreApellidoPrimeroBis.Length - pos).Trim & " " & _DNI.NombreApellidoSegundoBis
                    _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis.Substring(0, pos).Trim
                    If NombresarrayProcesar.Length >= 3 AndAlso EsArticulo(NombresarrayProcesar(NombresarrayProcesar.GetUpperBound(0) - 1)) Then
                        _DNI.NombreApellidoSegundoBis = NombresarrayProcesar(NombresarrayProcesar.GetUpperBound(0) - 1) & " " & _DNI.NombreApellidoSegundoBis
                        _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis.Substring(0, _DNI.NombreApellidoPrimeroBis.Length - NombresarrayProcesar(NombresarrayProcesar.GetUpperBound(0) - 1).Length)
                    End If
                End If
            End If
        End If

        ' Applied to all three Bis fields on every path that did not exit early, including when
        ' NombrePropioBis was empty.
        _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(_DNI.NombrePropioBis)
        _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoPrimeroBis)
        _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoSegundoBis)
    End Sub
    ''' <summary>
    ''' An empty date scores 0; otherwise DarFormatoFeccha formats it and, only if IsDate accepts
    ''' the result under the current culture, the formatted text is stored at 75. A rejected value
    ''' keeps its original text with confidence 0.
    ''' </summary>
    Public Sub AsignarFechaExpedicion()
        Dim FechaExpedicion As String

        If String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
            _DNI.FechaExpedicionConfianza = 0
            Exit Sub
        End If

        FechaExpedicion = DarFormatoFeccha(_DNI.FechaExpedicion, False)

        If IsDate(FechaExpedicion) Then
            _DNI.FechaExpedicion = FechaExpedicion
            _DNI.FechaExpedicionConfianza = 75
        Else
            _DNI.FechaExpedicionConfianza = 0
        End If
    End Sub

    ''' <summary>
    ''' Fills CodigoPais and Nacion in priority order: both faces equal with a known country name;
    ''' OCR-B trigram known; front trigram known; nationality known; then the same checks for each
    ''' single face, and finally nationality alone, corrected through ObtenerCorreccion if needed. A
    ''' recognised trigram without a country name sets CodigoPais and 100 but does not return, so
    ''' later steps may overwrite it and the closing line resets the confidence to 0 while keeping
    ''' the code.
    ''' </summary>
    Private Sub DedicirCodigoPaisNacionalidad()
        Dim PaisCorregido As String = ""

        _DNI.CodigoPaisConfianza = 0

        If Not String.IsNullOrEmpty(_DNI.CodigoPaisOCRB) AndAlso Not String.IsNullOrEmpty(_DNI.CodigoPaisCaraA) Then
            'Codigo leido correctamente en ambas caras
            If _DNI.CodigoPaisCaraA = _DNI.CodigoPaisOCRB Then
                ' When both faces agree but no country name is found, CodigoPais is already set
                ' and the checks below still run.
                _DNI.CodigoPais = _DNI.CodigoPaisOCRB
                PaisCorregido = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                If Not String.IsNullOrEmpty(PaisCorregido) Then
                    _DNI.CodigoPaisConfianza = 100
                    _DNI.Nacion = PaisCorregido
                    Exit Sub
                End If
            End If

            'Si se reconoce algún código de país se asigna (OCRB manda)
            If Diccionarios.Trigramas.ExisteClave(_DNI.CodigoPaisOCRB) Then
                _DNI.CodigoPais = _DNI.CodigoPaisOCRB
                _DNI.CodigoPaisConfianza = 100
                PaisCorregido = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                If Not String.IsNullOrEmpty(PaisCorregido) Then
                    _DNI.CodigoPaisConfianza = 100
                    _DNI.Nacion = PaisCorregido
                    Exit Sub
                End If
            End If

            'Si se reconoce algún código de país se asigna (Anverso manda)
            If Diccionarios.Trigramas.ExisteClave(_DNI.CodigoPaisCaraA) Then
                _DNI.CodigoPais = _DNI.CodigoPaisCaraA
                _DNI.CodigoPaisConfianza = 100
                PaisCorregido = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                If Not String.IsNullOrEmpty(PaisCorregido) Then
                    _DNI.CodigoPaisConfianza = 100
                    _DNI.Nacion = PaisCorregido
                    Exit Sub
                End If
            End If

            'Si hay nacionalidad se obtiene el código de país a partir de dicha nacionalidad
            If Not String.IsNullOrEmpty(_DNI.Nacion) AndAlso Diccionarios.Paises.ExisteClave(_DNI.Nacion) Then
                _DNI.CodigoPais = Diccionarios.PaisesInformacion.ObtenerTrigrama(_DNI.Nacion)
                _DNI.CodigoPaisConfianza = 100
                Exit Sub
            End If
        End If

        'Codigo leido solo en una cara
        If Not String.IsNullOrEmpty(_DNI.CodigoPaisOCRB) Then

            'Si se reconoce algún código de país se asigna como código de país y a partir de él se obtiene al nacionalidad
            If Diccionarios.Trigramas.ExisteClave(_DNI.CodigoPaisOCRB) Then
                _DNI.CodigoPais = _DNI.CodigoPaisOCRB
                _DNI.CodigoPaisConfianza = 100
                PaisCorregido = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                If Not String.IsNullOrEmpty(PaisCorregido) Then
                    _DNI.CodigoPaisConfianza = 100
                    _DNI.Nacion = PaisCorregido
                    Exit Sub
                End If

                'Si hay nacionalidad se obtiene el código de país a partir de dicha nacionalidad
                If Not String.IsNullOrEmpty(_DNI.Nacion) AndAlso Diccionarios.Paises.ExisteClave(_DNI.Nacion) Then
                    _DNI.CodigoPais = Diccionarios.PaisesInformacion.ObtenerTrigrama(_DNI.Nacion)
                    _DNI.CodigoPaisConfianza = 100
                    Exit Sub
                End If
            End If
        End If

        'Codigo leido solo en una cara
        If Not String.IsNullOrEmpty(_DNI.CodigoPaisCaraA) Then

            'Si se reconoce algún código de país se asigna como código de país y a partir de él se obtiene al nacionalidad
            If Diccionarios.Trigramas.ExisteClave(_DNI.CodigoPaisCaraA) Then
                _DNI.CodigoPais = _DNI.CodigoPaisCaraA
                _DNI.CodigoPaisConfianza = 100
                PaisCorregido = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                If Not String.IsNullOrEmpty(PaisCorregido) Then
                    _DNI.CodigoPaisConfianza = 100
                    _DNI.Nacion = PaisCorregido
                    Exit Sub
                End If

                'Si hay nacionalidad se obtiene el código de país a partir de dicha nacionalidad
                If Not String.IsNullOrEmpty(_DNI.Nacion) AndAlso Diccionarios.Paises.ExisteClave(_DNI.Nacion) Then
                    _DNI.CodigoPais = Diccionarios.PaisesInformacion.ObtenerTrigrama(_DNI.Nacion)
                    _DNI.CodigoPaisConfianza = 100
                    Exit Sub
                End If
            End If
        End If

        ' Last resort: a nationality that is not a known key is replaced by its correction and the
        ' code derived from it; with no correction the confidence ends at 0.
        If Not String.IsNullOrEmpty(_DNI.Nacion) Then

            'Si no se reconoce ningun codigo pais pero la nacionalidad no esta en blanco, lo obtenemos a partir de ella
            If Diccionarios.Paises.ExisteClave(_DNI.Nacion) Then
                _DNI.CodigoPais = Diccionarios.PaisesInformacion.ObtenerTrigrama(_DNI.Nacion)
                _DNI.CodigoPaisConfianza = 100
                Exit Sub
            Else

                'Si la nacionalidad no esta bien, intentamos corregirla
                Dim NacionalidadCorregida As String
                NacionalidadCorregida = Diccionarios.Paises.ObtenerCorreccion(_DNI.Nacion)

                If Not String.IsNullOrEmpty(NacionalidadCorregida) Then
                    _DNI.Nacion = NacionalidadCorregida
                    _DNI.CodigoPais = Diccionarios.PaisesInformacion.ObtenerTrigrama(_DNI.Nacion)
                    _DNI.CodigoPaisConfianza = 100
                    Exit Sub
                End If
            End If
        End If

        _DNI.CodigoPaisConfianza = 0
    End Sub

    ''' <summary>
    ''' Treats the birth province as a country name: a known name scores 100, a corrected one 90,
    ''' and otherwise it is overwritten by Nacion at 75, which also happens when Nacion is empty.
    ''' </summary>
    Public Sub DecidirPaisNacimimientoEnProvNacPorNombre()
        Dim ProvinciaCorregida As String = ""

        If Not String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) Then
            If Diccionarios.Paises.ExisteClave(_DNI.ProvinciaNacimiento) Then
                _DNI.ProvinciaNacimientoConfianza = 100
                Exit Sub

            Else
                'Si la provincia no es valida intentamos corregirla
                ProvinciaCorregida = Diccionarios.Paises.ObtenerCorreccion(_DNI.ProvinciaNacimiento)
                If Not String.IsNullOrEmpty(ProvinciaCorregida) Then
                    _DNI.ProvinciaNacimiento = ProvinciaCorregida
                    _DNI.ProvinciaNacimientoConfianza = 90
                    Exit Sub
                End If


            End If
        End If

        'Si llega hasta aqui es por que no ha quedado ningun codigo pais valido y asigna la nacionalidad de la persona.
        _DNI.ProvinciaNacimiento = _DNI.Nacion
        _DNI.ProvinciaNacimientoConfianza = 75

    End Sub

    ''' <summary>
    ''' Treats the birth province as a trigram and swaps in the country name; a known trigram
    ''' without a name gets 100 only briefly, because it falls through to the Nacion fallback at 75.
    ''' </summary>
    Public Sub DecidirPaisNacimimientoEnProvNac()
        Dim ProvinciaCorregida As String = ""

        If Not String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) Then
            If Diccionarios.Trigramas.ExisteClave(_DNI.ProvinciaNacimiento) Then
                _DNI.ProvinciaNacimientoConfianza = 100
                ProvinciaCorregida = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.ProvinciaNacimiento)

                If Not String.IsNullOrEmpty(ProvinciaCorregida) Then
                    _DNI.ProvinciaNacimiento = ProvinciaCorregida
                    Exit Sub
                End If


            End If
        End If

        'Si llega hasta aqui es por que no ha quedado ningun codigo pais valido y asigna la nacionalidad de la persona.
        _DNI.ProvinciaNacimiento = _DNI.Nacion
        _DNI.ProvinciaNacimientoConfianza = 75

    End Sub

    ''' <summary>
    ''' Reconciles the OCR-B code with the printed nationality. With both present: a known trigram
    ''' whose name equals Nacion gives 100; a different but known Nacion is kept at 50; an unknown
    ''' Nacion is replaced by the trigram's name at 100; a trigram with no name scores 90. An
    ''' unknown trigram falls back to Nacion (90), a corrected trigram (90) or a corrected Nacion
    ''' (75), and only the OCR-B code or only Nacion follow the branches below.
    ''' </summary>
    Public Sub DecidirNacionalidadEntreCodigoyNacion()
        Const PROPORCION_NACIONALIDAD_PAIS_ORIGEN As Integer = 90
        Dim PaisCorregido As String = ""
        Dim PaisAComprobar As String = ""

        _DNI.CodigoPaisConfianza = 0

        If Not String.IsNullOrEmpty(_DNI.CodigoPaisOCRB) AndAlso Not String.IsNullOrEmpty(_DNI.Nacion) Then
            'Codigo leido correctamente en las tres caras
            If Diccionarios.Trigramas.ExisteClave(_DNI.CodigoPaisOCRB) Then 'este if puede ir fuera
                _DNI.CodigoPais = _DNI.CodigoPaisOCRB
                _DNI.CodigoPaisConfianza = 100
                PaisCorregido = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)

                If Not String.IsNullOrEmpty(PaisCorregido) Then
                    ' Exact string equality with the name from PaisesInformacion, so a nationality
                    ' with other spelling or case goes to the ExisteClave test instead.
                    If PaisCorregido = _DNI.Nacion Then
                        _DNI.CodigoPaisConfianza = 100
                        _DNI.Nacion = PaisCorregido
                        Exit Sub
                    ElseIf Diccionarios.Paises.ExisteClave(_DNI.Nacion) Then
                        _DNI.CodigoPaisConfianza = 50
                        Exit Sub
                    Else
                        _DNI.CodigoPaisConfianza = 100
                        _DNI.Nacion = PaisCorregido
                        Exit Sub
                    End If
                Else 'Para algunos casos que ni siquiera se reconoce en nuestra tablas la nacionalidad pero si que leemos bien el trigrama 
                    'por ejemplo Kazajistan si es el caso no pongo que se lee que tiente 50% algo si que he leido bien
                    _DNI.CodigoPaisConfianza = PROPORCION_NACIONALIDAD_PAIS_ORIGEN
                    Exit Sub
                End If
            ElseIf Diccionarios.Paises.ExisteClave(_DNI.Nacion) Then

                _DNI.CodigoPais = Diccionarios.PaisesInformacion.ObtenerTrigrama(_DNI.Nacion)
                _DNI.CodigoPaisConfianza = PROPORCION_NACIONALIDAD_PAIS_ORIGEN
                Exit Sub
            End If

            PaisAComprobar = Diccionarios.Trigramas.ObtenerCorreccion(_DNI.CodigoPaisOCRB)
            If Not String.IsNullOrEmpty(PaisAComprobar) Then
                _DNI.CodigoPais = PaisAComprobar
                _DNI.CodigoPaisConfianza = PROPORCION_NACIONALIDAD_PAIS_ORIGEN
                _DNI.Nacion = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                Exit Sub
            End If

            PaisAComprobar = Diccionarios.Paises.ObtenerCorreccion(_DNI.Nacion)
            If Not String.IsNullOrEmpty(PaisAComprobar) Then
                _DNI.Nacion = PaisAComprobar
                _DNI.CodigoPaisConfianza = 75
                _DNI.CodigoPais = Diccionarios.PaisesInformacion.ObtenerTrigrama(_DNI.Nacion)
                Exit Sub
            End If
        End If

        'Si solo esta el código de Pais OCRB
        If Not String.IsNullOrEmpty(_DNI.CodigoPaisOCRB) Then
            If Diccionarios.Trigramas.ExisteClave(_DNI.CodigoPaisOCRB) Then
                _DNI.CodigoPais = _DNI.CodigoPaisOCRB
                _DNI.CodigoPaisConfianza = PROPORCION_NACIONALIDAD_PAIS_ORIGEN
                PaisCorregido = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                If Not String.IsNullOrEmpty(PaisCorregido) Then
                    _DNI.CodigoPaisConfianza = 100
                    _DNI.Nacion = PaisCorregido
                    Exit Sub
                End If
            Else
                PaisAComprobar = Diccionarios.Trigramas.ObtenerCorreccion(_DNI.CodigoPaisOCRB)
                'si es falso no agrego no lo pongo a nada vacio. 
                If Not String.IsNullOrEmpty(PaisAComprobar) Then
                    _DNI.CodigoPais = PaisAComprobar
                    _DNI.CodigoPaisConfianza = PROPORCION_NACIONALIDAD_PAIS_ORIGEN
                    _DNI.Nacion = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                    Exit Sub
                End If
            End If
        Else 'solo se considera nacionalidad

            If Not String.IsNullOrEmpty(_DNI.Nacion) Then

                'Si no se reconoce ningun codigo pais pero la nacionalidad no esta en blanco, lo obtenemos a partir de ella
                If Diccionarios.Paises.ExisteClave(_DNI.Nacion) Then
                    _DNI.CodigoPais = Diccionarios.PaisesInformacion.ObtenerTrigrama(_DNI.Nacion)
                    _DNI.CodigoPaisConfianza = 100
                    Exit Sub
                Else

                    'Si la nacionalidad no esta bien, intentamos corregirla
                    PaisAComprobar = Diccionarios.Paises.ObtenerCorreccion(_DNI.Nacion)
                    If Not String.IsNullOrEmpty(PaisAComprobar) Then
                        _DNI.Nacion = PaisAComprobar
                        _DNI.CodigoPaisConfianza = 75
                        _DNI.CodigoPais = Diccionarios.PaisesInformacion.ObtenerTrigrama(_DNI.Nacion)
                        Exit Sub
                    End If
                End If
            End If

            _DNI.CodigoPaisConfianza = 0
        End If
    End Sub

    ''' <summary>
    ''' Same comparison as DigitoControlNumeroDNICorrecto, but applied to NumeroSoporte against the
    ''' same stored digit DigitoControl1NumDocOCRB.
    ''' </summary>
    Public Function DigitoControlNumeroSoporteCorrecto() As Boolean
        Dim DigitoControlNumeroCorrecto As Boolean
        DigitoControlNumeroCorrecto = False
        If Not String.IsNullOrEmpty(_DNI.DigitoControl1NumDocOCRB) Then
            If IsNumeric(_DNI.DigitoControl1NumDocOCRB) AndAlso CalcularDigitoControlCampoOCRB(_DNI.NumeroSoporte) = CDbl(_DNI.DigitoControl1NumDocOCRB) Then
                DigitoControlNumeroCorrecto = True
            End If
        End If
        Return DigitoControlNumeroCorrecto
    End Function

    ''' <summary>
    ''' The support number itself is never altered here: 100 when the check digit matches, 50 for
    ''' any other nine-character value, 0 otherwise or when empty.
    ''' </summary>
    Public Sub AsignarNumeroSoporteConfianza()

        If String.IsNullOrEmpty(_DNI.NumeroSoporte) Then
            _DNI.NumeroSoporteConfianza = 0
            Exit Sub
        End If

        If DigitoControlNumeroSoporteCorrecto() Then
            _DNI.NumeroSoporteConfianza = 100
        Else
            If _DNI.NumeroSoporte.Length = 9 Then
                _DNI.NumeroSoporteConfianza = 50
            Else
                _DNI.NumeroSoporteConfianza = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' A matching digit with E followed by eight digits scores 100; otherwise the value is rebuilt
    ''' as E plus ArreglarPosibleNumero of characters two to nine and rechecked (90 or 50). A
    ''' non-matching nine-character value has its first character passed through
    ''' ArreglarPosibleLetras and the rest through ArreglarPosibleNumero, then is rechecked the same
    ''' way. Substring(1, 8) needs at least nine characters.
    ''' </summary>
    Public Sub AsignarNumeroSoporteConfianzaNIE()

        If String.IsNullOrEmpty(_DNI.NumeroSoporte) Then
            _DNI.NumeroSoporteConfianza = 0
            Exit Sub
        End If

        If DigitoControlNumeroSoporteCorrecto() Then
            ' Example: EI2345678 starts with E but I2345678 is not all digits, so it is rebuilt
            ' and its confidence depends on the recheck.
            If _DNI.NumeroSoporte.StartsWith("E") AndAlso EsCadenaSoloNumeros(_DNI.NumeroSoporte.Substring(1, 8)) Then
                _DNI.NumeroSoporteConfianza = 100
            Else
                _DNI.NumeroSoporte = "E" & ArreglarPosibleNumero(_DNI.NumeroSoporte.Substring(1, 8))

                If Me.DigitoControlNumeroSoporteCorrecto Then
                    _DNI.NumeroSoporteConfianza = 90
                Else

                    _DNI.NumeroSoporteConfianza = 50
                End If
            End If
        Else
            If _DNI.NumeroSoporte.Length = 9 Then
                _DNI.NumeroSoporte = ArreglarPosibleLetras(_DNI.NumeroSoporte.Substring(0, 1)) & ArreglarPosibleNumero(_DNI.NumeroSoporte.Substring(1, 8))


                If Me.DigitoControlNumeroSoporteCorrecto Then
                    _DNI.NumeroSoporteConfianza = 90
                Else

                    _DNI.NumeroSoporteConfianza = 50
                End If
            Else

                _DNI.NumeroSoporteConfianza = 0
            End If
        End If

    End Sub
End Class
