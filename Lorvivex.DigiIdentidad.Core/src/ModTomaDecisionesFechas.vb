' Chooses and repairs the issue, expiry and birth dates of an identity document, working on one
' ntnDocumentoIdentidad passed ByRef whose date strings and 0 to 100 confidence scores each
' routine overwrites in place. Each date can come from a plain field and from an OCRB counterpart,
' and disagreements between them are settled by comparing the formatted values, by the OCRB check
' digits (DigitoControlFechaCadCorrecto, DigitoControlFechaNacCorrecto) and by whether the
' issue-to-expiry span is five or ten years. A missing or doubtful issue date is rebuilt from the
' expiry, or the expiry from the issue date, by shifting the year. Most routines cut day, month
' and year at positions 0, 3 and 6, so they expect dd/MM/yyyy text after
' ModFuncionesCadenas.DarFormatoFeccha. Separate routines clear impossible values, fill
' confidences still at 0, and derive foreign issue dates from the issuing country code.
Imports Lorvivex.DigiIdentidad.DeteccionTipos
Imports Lorvivex.ImageUtilities.Interfaces.Enumerados

Module ModTomaDecisionesFechas


    ''' <summary>
    ''' En esta función se decide, la fecha expedicion y caducidad más acertadas. Es la más importante.
    ''' Abarca el tipo extranjero. De momento Suecia y Rumania, Noruega, Italia, Polonia, Suiza. Estos paises introducen la 
    ''' fecha de caducidad pero no la de expedicion
    ''' </summary>

    Public Sub DecidirFechaExpedYCaducidad(ByRef _DNI As ntnDocumentoIdentidad)
        ' FechaCadTemp and FechaExpedicionTemp hold formatted copies that the final tipofecha case
        ' 3 writes back into the document instead of the raw fields.
        Dim FechaCadTemp As String = ""
        Dim FechaCadOCRBTemp As String = ""
        Dim FechaExpedicionTemp As String = ""

        ' TFechaExpedicion and TFechaCad are filled by TryParse in tipostring cases 2 and 3 and
        ' later give the day span in tipofecha case 3.
        Dim TFechaCad As Date
        Dim TFechaCadOcrb As Date
        Dim TFechaExpedicion As Date

        ' lAño holds a day count despite its name, because DateDiff with DayOfYear counts days.
        ' Ten calendar years are 3652 or 3653 days and five are 1826 or 1827, depending on how
        ' many 29 Februaries fall inside: 15/03/2015 to 15/03/2025 spans three of them, giving
        ' 3650 + 3 = 3653.
        Dim lAño As Long
        ' tipostring records which input strings are present (1 to 4 for all three or a pair, 5 to
        ' 7 for a single one). tipofecha is set only in cases 2 and 3: 1 or 2 while the issue date
        ' is being tested, then 3 both usable, 4 expiry only, 5 issue only, 6 neither, and it
        ' chooses the final step.
        Dim tipostring As Integer = 0
        Dim tipofecha As Integer = 0

        ' Tests run from most to fewest fields, so all three present gives 1 and otherwise the
        ' first matching pair wins; a single field is handled inline in the Else below.
        If (Not String.IsNullOrEmpty(_DNI.FechaCaducidad) And Not String.IsNullOrEmpty(_DNI.FechaCaducidadOCRB) And Not String.IsNullOrEmpty(_DNI.FechaExpedicion)) Then
            tipostring = 1
        ElseIf (Not String.IsNullOrEmpty(_DNI.FechaCaducidad) And Not String.IsNullOrEmpty(_DNI.FechaExpedicion)) Then
            tipostring = 2
        ElseIf (Not String.IsNullOrEmpty(_DNI.FechaCaducidadOCRB) And Not String.IsNullOrEmpty(_DNI.FechaExpedicion)) Then
            tipostring = 3
        ElseIf (Not String.IsNullOrEmpty(_DNI.FechaCaducidadOCRB) And Not String.IsNullOrEmpty(_DNI.FechaCaducidad)) Then
            tipostring = 4
        Else
            ' Only the printed expiry exists, so the issue confidence is zeroed before anything
            ' else.
            If (Not String.IsNullOrEmpty(_DNI.FechaCaducidad)) Then
                tipostring = 5
                _DNI.FechaExpedicionConfianza = 0

                'El nueva documentoSepain si esta fecha es distinta de solo numeros no vale
                If _DNI.FechaCaducidad.IndexOf("PERM") >= 0 OrElse ModFuncionesCadenas.EsCadenaSoloLetras(_DNI.FechaCaducidad) OrElse _DNI.FechaCaducidad = "01/01/9999" OrElse _DNI.FechaCaducidad = "31/12/9999" Then
                    _DNI.FechaCaducidad = "PERMANENTE"
                    _DNI.FechaCaducidadOCRB = "31/12/9999"
                    _DNI.FechaCaducidadConfianza = 100
                    Exit Sub
                Else
                    _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)

                    If Date.TryParse(_DNI.FechaCaducidad, TFechaCad) Then
                        ' Year() converts the string again; a parsed year above 2999 other than
                        ' 9999 is kept at confidence 25 and the issue date is not touched.
                        If Year(_DNI.FechaCaducidad) > 2999 AndAlso Year(_DNI.FechaCaducidad) <> 9999 Then
                            _DNI.FechaCaducidadConfianza = 25
                            Exit Sub
                        Else
                            ArreglarFechaExpConCaducidad(_DNI)
                            _DNI.FechaCaducidadConfianza = 75
                            Exit Sub
                        End If
                    Else
                        _DNI.FechaCaducidadConfianza = 0
                        Exit Sub
                    End If
                End If

            ElseIf (Not String.IsNullOrEmpty(_DNI.FechaCaducidadOCRB)) Then
                ' Only the OCRB expiry exists: it is copied into FechaCaducidad and formatted
                ' there, while FechaCaducidadOCRB keeps its raw text for the marker test below.
                tipostring = 6
                _DNI.FechaExpedicionConfianza = 0
                _DNI.FechaCaducidad = _DNI.FechaCaducidadOCRB
                _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)

                If Date.TryParse(_DNI.FechaCaducidad, TFechaCad) Then
                    ' The permanent markers are compared with the raw OCRB text, not with the
                    ' formatted copy.
                    If _DNI.FechaCaducidadOCRB = "991231" OrElse _DNI.FechaCaducidadOCRB = "990101" Then
                        If tipofecha = 1 Then
                            _DNI.FechaExpedicionConfianza = 90
                        Else
                            _DNI.FechaExpedicionConfianza = 0
                        End If
                        _DNI.FechaExpedicion = FechaExpedicionTemp
                        _DNI.FechaCaducidad = "PERMANENTE"
                        _DNI.FechaCaducidadOCRB = "31/12/9999"
                        _DNI.FechaCaducidadConfianza = 90
                        Exit Sub
                    Else
                        ArreglarFechaExpConCaducidad(_DNI)
                        _DNI.FechaCaducidadConfianza = 90
                        Exit Sub
                    End If
                Else
                    _DNI.FechaCaducidadConfianza = 0
                    Exit Sub
                End If

            ElseIf (Not String.IsNullOrEmpty(_DNI.FechaExpedicion)) Then
                ' Only the issue date exists: when its formatted value is a date it gets 90 and
                ' the expiry is built ten years later, e.g. 15/03/2015 gives 15/03/2025. No
                ' tipostring or tipofecha case handles 7 afterwards, so the method ends after this
                ' branch.
                tipostring = 7

                _DNI.FechaExpedicion = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaExpedicion, True)
                _DNI.FechaCaducidadConfianza = 0

                If IsDate(_DNI.FechaExpedicion) Then

                    _DNI.FechaExpedicionConfianza = 90

                    ' Right returns text, and + with an Integer makes VB add numerically ("2015" +
                    ' 10 = 2025); Val turns the sum back into digits appended to the dd/MM/
                    ' prefix.
                    _DNI.FechaCaducidad = _DNI.FechaExpedicion.Substring(0, 6) & Val(Right(_DNI.FechaExpedicion, 4) + 10).ToString
                Else
                    _DNI.FechaExpedicionConfianza = 0
                End If
            Else
                'no hay ningun dato, no deberia llegar aquí nunca
                _DNI.FechaCaducidadConfianza = 0
                _DNI.FechaExpedicionConfianza = 0
                Exit Sub
            End If
        End If

        ' Cases 1 and 4 end in Exit Sub on every path; cases 2 and 3 may fall through to the
        ' tipofecha Select.
        Select Case tipostring

            Case 1 ' Tenemos fechas de expedicion, caducidad y caducidad ocrb  (4 combinaciones)

                ' The issue date is normalised first because every branch of case 1 may test it
                ' with IsDate or parse it.
                _DNI.FechaExpedicion = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaExpedicion, True)
                'Solucionamos los problemas de fechas no validas
                If _DNI.FechaCaducidad.IndexOf("PERM") >= 0 OrElse _DNI.FechaCaducidadOCRB = "991231" OrElse _DNI.FechaCaducidadOCRB = "990101" OrElse _DNI.FechaCaducidad = "01019999" Then

                    If IsDate(_DNI.FechaExpedicion) Then
                        _DNI.FechaExpedicionConfianza = 90
                    Else
                        _DNI.FechaExpedicionConfianza = 0
                    End If
                    _DNI.FechaCaducidad = "PERMANENTE"
                    _DNI.FechaCaducidadOCRB = "31/12/9999"
                    _DNI.FechaCaducidadConfianza = 100
                    Exit Sub
                Else
                    _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)

                    ' The OCRB expiry is formatted into a scratch copy so FechaCaducidadOCRB keeps
                    ' the raw text that DigitoControlFechaCadCorrecto reads when it computes the
                    ' check digit.
                    FechaCadOCRBTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)
                    If (IsDate(_DNI.FechaCaducidad) And IsDate(FechaCadOCRBTemp)) Then ' Fecha de caducidad correcta y fecha de caducidad OCRB correcta
                        If _DNI.FechaCaducidad = FechaCadOCRBTemp Then ' Fecha de caducidad coinciden correcto
                            If (IsDate(_DNI.FechaExpedicion)) Then
                                ' Both expiries agree, so the issue date is judged by its day span
                                ' to that expiry: ten or five years gives 100. Any other span
                                ' rebuilds the issue date at 25, except on eDNI40 documents, where
                                ' only a span of 3621 does so and other spans keep the read date
                                ' at 90.
                                lAño = DateDiff(DateInterval.DayOfYear, DateTime.Parse(_DNI.FechaExpedicion), DateTime.Parse(_DNI.FechaCaducidad))
                                If (lAño = 3653 Or lAño = 3652 Or lAño = 1827 Or lAño = 1826) Then ' Fecha de expedición correcta
                                    _DNI.FechaExpedicionConfianza = 100
                                ElseIf (_DNI.TipoDeDocumento <> ntnTipoDocumento.eDNI40 OrElse lAño = 3621) Then ' Fecha de expedición mal
                                    _DNI.FechaExpedicionConfianza = 25
                                    ArreglarFechaExpConCaducidad(_DNI) ' Tomamos la caducidad 
                                Else
                                    _DNI.FechaExpedicionConfianza = 90
                                End If
                            Else ' Fecha de expedición no correcta
                                _DNI.FechaExpedicionConfianza = 25
                                ArreglarFechaExpConCaducidad(_DNI) ' Tomamos la caducidad 
                            End If
                            _DNI.FechaCaducidadConfianza = 100
                            Exit Sub

                        Else ' Fecha de caducidad no coinciden
                            If (IsDate(_DNI.FechaExpedicion)) Then
                                ' Expiries disagree but the issue date parses: a matching OCRB
                                ' check digit makes the OCRB expiry win at 100 before the same
                                ' span test, in which 3657 also forces a rebuild on eDNI40.
                                If DigitoControlFechaCadCorrecto(_DNI) Then
                                    _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)
                                    _DNI.FechaCaducidadConfianza = 100
                                    lAño = DateDiff(DateInterval.DayOfYear, DateTime.Parse(_DNI.FechaExpedicion), DateTime.Parse(_DNI.FechaCaducidad))
                                    If (lAño = 3653 Or lAño = 3652 Or lAño = 1827 Or lAño = 1826) Then
                                        _DNI.FechaExpedicionConfianza = 100
                                        Exit Sub
                                    ElseIf _DNI.TipoDeDocumento <> ntnTipoDocumento.eDNI40 OrElse lAño = 3621 OrElse lAño = 3657 Then
                                        _DNI.FechaExpedicionConfianza = 25
                                        ArreglarFechaExpConCaducidad(_DNI) ' Tomamos la caducidad
                                        Exit Sub
                                    Else
                                        _DNI.FechaExpedicionConfianza = 90
                                        Exit Sub
                                    End If
                                Else ' Caducidad ocrb no es correcta
                                    ' Check digit failed: the span is first tried against the
                                    ' printed expiry, and a ten- or five-year span accepts both
                                    ' dates while leaving the expiry confidence as it was.
                                    lAño = DateDiff(DateInterval.DayOfYear, DateTime.Parse(_DNI.FechaExpedicion), DateTime.Parse(_DNI.FechaCaducidad))
                                    If (lAño = 3653 Or lAño = 3652 Or lAño = 1827 Or lAño = 1826) Then
                                        _DNI.FechaExpedicionConfianza = 100
                                        Exit Sub
                                    End If

                                    'let's see if caducidadOcrb era bien
                                    lAño = DateDiff(DateInterval.DayOfYear, DateTime.Parse(_DNI.FechaExpedicion), DateTime.Parse(FechaCadOCRBTemp))
                                    ' Then the same span test runs against the formatted OCRB
                                    ' expiry; if it fits, the OCRB value replaces the printed one
                                    ' at 100, otherwise documents other than eDNI40 get an issue
                                    ' date rebuilt from the printed expiry.
                                    If (lAño = 3653 Or lAño = 3652 Or lAño = 1827 Or lAño = 1826) Then
                                        _DNI.FechaExpedicionConfianza = 100
                                        _DNI.FechaCaducidadConfianza = 100
                                        _DNI.FechaCaducidad = FechaCadOCRBTemp
                                    Else
                                        If _DNI.TipoDeDocumento <> ntnTipoDocumento.eDNI40 Then
                                            ArreglarFechaExpConCaducidad(_DNI)
                                        End If
                                    End If
                                    Exit Sub
                                End If
                            Else ' no IsDate(_DNI.FechaExpedicion)
                                ' Issue date unusable: with a valid check digit the OCRB expiry is
                                ' taken at 90 and a provisional issue date ten years earlier is
                                ' built by string arithmetic (15/03/2025 gives 15/03/2015) at 0;
                                ' in both branches ArreglarFechaExpConCaducidad then reworks the
                                ' issue date.
                                If DigitoControlFechaCadCorrecto(_DNI) Then
                                    _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)

                                    _DNI.FechaExpedicion = _DNI.FechaCaducidad.Substring(0, 6) & Val(Right(_DNI.FechaCaducidad, 4) - 10).ToString
                                    _DNI.FechaExpedicionConfianza = 0
                                    _DNI.FechaCaducidadConfianza = 90
                                Else
                                    _DNI.FechaCaducidadConfianza = 50
                                End If
                                ArreglarFechaExpConCaducidad(_DNI)
                                Exit Sub
                            End If
                        End If
                    Else

                        ' Not both expiries parse: a valid OCRB expiry replaces the printed one
                        ' before the issue date is examined.
                        If IsDate(FechaCadOCRBTemp) Then
                            _DNI.FechaCaducidad = FechaCadOCRBTemp
                        End If

                        If IsDate(_DNI.FechaExpedicion) Then
                            If IsDate(_DNI.FechaCaducidad) Then
                                lAño = DateDiff(DateInterval.DayOfYear, DateTime.Parse(_DNI.FechaExpedicion), DateTime.Parse(_DNI.FechaCaducidad))
                                If (lAño = 3653 Or lAño = 3652 Or lAño = 1827 Or lAño = 1826) Then
                                    _DNI.FechaExpedicionConfianza = 100
                                    Exit Sub
                                Else 'Fecha de expedicion y fecha de caducidad mal 
                                    ' Span outside five or ten years: the expiry is taken from
                                    ' OCRB at 90 only with a matching check digit, otherwise it
                                    ' drops to 25; the issue date drops to 25 and is rebuilt
                                    ' except on eDNI40.
                                    If DigitoControlFechaCadCorrecto(_DNI) Then
                                        _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)
                                        _DNI.FechaCaducidadConfianza = 90
                                    Else
                                        _DNI.FechaCaducidadConfianza = 25
                                    End If
                                    _DNI.FechaExpedicionConfianza = 25
                                    If (_DNI.TipoDeDocumento <> ntnTipoDocumento.eDNI40) Then
                                        ArreglarFechaExpConCaducidad(_DNI)
                                    End If

                                    Exit Sub
                                End If
                            Else ' La fecha de expedicion está bien y la de caducidad no
                                'Cogemos la caducidad ocrb
                                If DigitoControlFechaCadCorrecto(_DNI) Then
                                    ' Issue date valid but no usable expiry: OCRB is taken only on
                                    ' a matching check digit; otherwise the expiry is rebuilt from
                                    ' the issue date.
                                    _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)
                                    _DNI.FechaCaducidadConfianza = 90
                                Else
                                    _DNI.FechaCaducidadConfianza = 0
                                    ' Fecha de caducidad igual a la de expedicion mas 10 ó 5 
                                    ArreglarFechaCaducidadConExpedicion(_DNI)
                                End If
                                Exit Sub
                            End If
                        Else
                            ' Issue date unusable here, so the expiry stays at 50 and the issue
                            ' date is derived from it.
                            _DNI.FechaCaducidadConfianza = 50
                            'Calculammos la fecha de expedición 
                            ArreglarFechaExpConCaducidad(_DNI)
                            Exit Sub
                        End If
                    End If
                End If
            ' Apart from its permanent branch, case 2 only sets tipofecha; the tipofecha Select at
            ' the end writes the result.
            Case 2 ' Expedición y caducidad
                ' tipofecha 1 means the formatted issue date parses and 2 that it does not; the
                ' parsed value stays in TFechaExpedicion for the span test.
                FechaExpedicionTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaExpedicion, True)

                If Date.TryParse(FechaExpedicionTemp, TFechaExpedicion) Then
                    tipofecha = 1
                Else
                    tipofecha = 2
                End If 'fechas Expedicion en string y formato

                'Solucionamos los problemas de fechas no validas
                If _DNI.FechaCaducidad.IndexOf("PERM") >= 0 OrElse ModFuncionesCadenas.EsCadenaSoloLetras(_DNI.FechaCaducidad) Then
                    'CaducidadPermanente
                    If tipofecha = 1 Then
                        _DNI.FechaExpedicionConfianza = 90
                    Else
                        _DNI.FechaExpedicionConfianza = 0
                    End If
                    _DNI.FechaExpedicion = FechaExpedicionTemp
                    _DNI.FechaCaducidad = "PERMANENTE"
                    _DNI.FechaCaducidadOCRB = "31/12/9999"
                    _DNI.FechaCaducidadConfianza = 90
                    Exit Sub
                Else
                    FechaCadTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)
                    If Date.TryParse(FechaCadTemp, TFechaCad) Then
                        'Solo nos queda la caducidad valida. 
                        _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)
                        If (tipofecha = 1) Then
                            tipofecha = 3
                            ' Identical formatted issue and expiry dates cannot both stand. If
                            ' that date is not today the issue date is dropped (tipofecha 4,
                            ' expiry only); if it is today the expiry copy is cleared instead
                            ' (tipofecha 5, issue only).
                            If (FechaCadTemp = FechaExpedicionTemp) Then
                                If DateDiff(DateInterval.Day, TFechaExpedicion, DateTime.Today) <> 0 Then
                                    ' La fecha de expedición es la misma que la de caducidad.Motivo expedición
                                    FechaExpedicionTemp = ""
                                    tipofecha = 4
                                Else
                                    FechaCadTemp = ""
                                    tipofecha = 5
                                End If
                            End If
                        Else
                            tipofecha = 4
                        End If
                    Else ' Solo  hay expedicion
                        ' Expiry does not parse: 5 when the issue date alone is usable, 6 when
                        ' neither is.
                        If (tipofecha = 1) Then
                            tipofecha = 5
                        Else
                            tipofecha = 6
                        End If
                    End If
                End If
            Case 3 ' Fecha de expedición y caducidad ocrb
                ' Case 3: the OCRB expiry stands in for the missing printed one and goes through
                ' the same classification as case 2.
                _DNI.FechaCaducidad = _DNI.FechaCaducidadOCRB
                FechaExpedicionTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaExpedicion, True)
                If Date.TryParse(FechaExpedicionTemp, TFechaExpedicion) Then
                    tipofecha = 1
                Else
                    tipofecha = 2
                End If

                'Solucionamos los problemas de fechas no validas
                FechaCadTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)
                If Date.TryParse(FechaCadTemp, TFechaCad) Then
                    'Solo nos queda la caducidad valida. 
                    _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)
                    ' The permanent test runs on the raw OCRB text and only after its formatted
                    ' copy parsed; a marker whose formatted form does not parse falls through to
                    ' tipofecha 5 or 6.
                    If (_DNI.FechaCaducidadOCRB = "991231" OrElse _DNI.FechaCaducidadOCRB = "990101") Then
                        'CaducidadPermanente
                        If tipofecha = 1 Then
                            _DNI.FechaExpedicionConfianza = 90
                        Else
                            _DNI.FechaExpedicionConfianza = 0
                        End If
                        _DNI.FechaExpedicion = FechaExpedicionTemp
                        _DNI.FechaCaducidad = "PERMANENTE"
                        _DNI.FechaCaducidadOCRB = "31/12/9999"
                        _DNI.FechaCaducidadConfianza = 90
                        Exit Sub
                    Else
                        If tipofecha = 1 Then
                            tipofecha = 3
                        Else
                            tipofecha = 4
                        End If
                    End If
                Else ' Solo  hay expedicion
                    If (tipofecha = 1) Then
                        tipofecha = 5
                    Else
                        tipofecha = 6
                    End If
                End If
            Case 4 'Tenemos caducidad y caducidad ocrb ( 4 combinaciones ) Sigue la caducidad
                ' Case 4 has no issue date, so its confidence is 0 and the expiries decide alone;
                ' markers are matched on raw text, 01019999 and 31129999 for the printed field and
                ' 990101 and 991231 for OCRB.
                _DNI.FechaExpedicionConfianza = 0

                'Solucionamos los problemas de fechas no validas
                If _DNI.FechaCaducidad.IndexOf("PERM") >= 0 OrElse ModFuncionesCadenas.EsCadenaSoloLetras(_DNI.FechaCaducidad) OrElse _DNI.FechaCaducidad = "01019999" OrElse _DNI.FechaCaducidadOCRB = "990101" OrElse _DNI.FechaCaducidad = "31129999" OrElse _DNI.FechaCaducidadOCRB = "991231" Then
                    'CaducidadPermanente
                    _DNI.FechaCaducidad = "PERMANENTE"
                    _DNI.FechaCaducidadOCRB = "31/12/9999"
                    _DNI.FechaCaducidadConfianza = 90
                    Exit Sub
                Else
                    FechaCadTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)
                    FechaCadOCRBTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)
                    ' Las dos cadimos la formateamos
                    Dim TFechaCadTemp As Date
                    Dim TFechaCadOcrbTemp As Date
                    ' A failed TryParse leaves the default Date in its target, and the OCRB value
                    ' is set to Nothing, the same default, when it is not a date; the test below
                    ' treats that default as absent.
                    Date.TryParse(FechaCadTemp, TFechaCadTemp)
                    If IsDate(FechaCadOCRBTemp) Then
                        Date.TryParse(FechaCadOCRBTemp, TFechaCadOcrbTemp)
                    Else
                        TFechaCadOcrbTemp = Nothing
                    End If

                    ' IsDate(FechaCadTemp) stops two unparsable values, both left at the default
                    ' Date, from counting as a match. On a match both fields get the printed
                    ' formatted text at 90.
                    If TFechaCadTemp = TFechaCadOcrbTemp AndAlso IsDate(FechaCadTemp) Then 'Las fechas son iguales mejor. Ninguna tiene error
                        _DNI.FechaCaducidadOCRB = FechaCadTemp
                        _DNI.FechaCaducidad = FechaCadTemp
                        _DNI.FechaCaducidadConfianza = 90
                    Else
                        'Son las dos correctas. Cogemos la más de nosotros
                        If Not TFechaCadOcrbTemp = Nothing Then
                            ' A matching OCRB check digit makes the OCRB expiry win outright.
                            ' Otherwise the later of the two dates always becomes FechaCaducidad
                            ' and the earlier one is kept in FechaCaducidadOCRB, both at
                            ' confidence 50.
                            If DigitoControlFechaCadCorrecto(_DNI) Then
                                'la fecha OCR tiene el formato de año correctamente introducido porque el OCR NO se confunde. 0 por 9
                                _DNI.FechaCaducidad = FechaCadOCRBTemp
                                _DNI.FechaCaducidadOCRB = FechaCadOCRBTemp
                                _DNI.FechaCaducidadConfianza = 90
                            ElseIf TFechaCadTemp > TFechaCadOcrbTemp Then
                                _DNI.FechaCaducidadOCRB = FechaCadOCRBTemp
                                _DNI.FechaCaducidad = FechaCadTemp
                                _DNI.FechaCaducidadConfianza = 50
                            Else
                                _DNI.FechaCaducidadOCRB = FechaCadTemp
                                _DNI.FechaCaducidad = FechaCadOCRBTemp
                                _DNI.FechaCaducidadConfianza = 50
                            End If
                        Else
                            ' OCRB expiry unusable: the printed value is kept, at 50 if it is a
                            ' date and 0 otherwise.
                            _DNI.FechaCaducidad = FechaCadTemp
                            _DNI.FechaCaducidadConfianza = If(IsDate(FechaCadTemp), 50, 0)
                        End If
                    End If
                    'Calculamos la fecha de expedición
                    ArreglarFechaExpConCaducidad(_DNI)
                    Exit Sub
                End If
        End Select

        ' Only cases 2 and 3 set tipofecha to 3 or above, so for every other path none of these
        ' cases runs.
        Select Case tipofecha
            Case 3
                ' Both parsed dates were filled by successful TryParse calls on the way to
                ' tipofecha 3; the formatted copies, not the raw fields, are written back at 100
                ' or 50.
                lAño = DateDiff(DateInterval.DayOfYear, TFechaExpedicion, TFechaCad)

                If (lAño = 3653 Or lAño = 3652 Or lAño = 1827 Or lAño = 1826) Then ' Fecha de expedición correcta
                    _DNI.FechaCaducidadConfianza = 100
                    _DNI.FechaExpedicionConfianza = 100
                    _DNI.FechaExpedicion = FechaExpedicionTemp
                    _DNI.FechaCaducidad = FechaCadTemp
                Else
                    _DNI.FechaCaducidadConfianza = 50
                    _DNI.FechaExpedicionConfianza = 50
                    _DNI.FechaExpedicion = FechaExpedicionTemp
                    _DNI.FechaCaducidad = FechaCadTemp
                End If
            Case 4
                ' ArreglarFechaExpConCaducidad reads the document fields, so clearing
                ' FechaExpedicionTemp in case 2 does not affect what it works on.
                ArreglarFechaExpConCaducidad(_DNI)
            Case 5 'solo expedicion
                ' Both fields are formatted first because ArreglarFechaCaducidadConExpedicion cuts
                ' them at fixed positions without length checks.
                _DNI.FechaExpedicion = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaExpedicion, True)
                _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)

                ArreglarFechaCaducidadConExpedicion(_DNI)
            Case 6 'no hay fechas
                _DNI.FechaCaducidadConfianza = 0
                _DNI.FechaExpedicionConfianza = 0
        End Select
    End Sub

    ''' <summary>
    ''' En esta función se rellena la fecha de expedicion a partir de la de caducidad.
    ''' </summary>

    Public Sub ArreglarFechaExpConCaducidad(ByRef _DNI As ntnDocumentoIdentidad)
        ' Repairs the issue date using the expiry as reference; it does nothing unless an issue
        ' date exists and the expiry has at least 10 characters, which are read as dd/MM/yyyy.
        Dim FechaCadTemp As String = ""
        Dim FechaExpedTemp As String = ""
        Dim dia As String = ""
        Dim mes As String = ""
        Dim ano As String = ""

        Dim dia2 As String = ""
        Dim mes2 As String = ""
        Dim ano2 As String = ""

        If Not String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
            If _DNI.FechaCaducidad.Length >= 10 Then
                dia2 = _DNI.FechaCaducidad.Substring(0, 2)
                mes2 = _DNI.FechaCaducidad.Substring(3, 2)
                ano2 = _DNI.FechaCaducidad.Substring(6, 4)

                ' The issue date may be 10 characters (dd/MM/yyyy), 9 (one-digit day) or any other
                ' length of at least 4, in which case only its last four characters are kept as
                ' the year and day and month come from the expiry; shorter text is left unchanged.
                If (_DNI.FechaExpedicion.Length = 10) Then
                    dia = _DNI.FechaExpedicion.Substring(0, 2)
                    mes = _DNI.FechaExpedicion.Substring(3, 2)
                    ano = _DNI.FechaExpedicion.Substring(6, 4)
                ElseIf (_DNI.FechaExpedicion.Length = 9) Then
                    dia = _DNI.FechaExpedicion.Substring(0, 1)
                    mes = _DNI.FechaExpedicion.Substring(2, 2)
                    ano = _DNI.FechaExpedicion.Substring(5, 4)
                ElseIf (_DNI.FechaExpedicion.Length >= 4) Then
                    dia = dia2
                    mes = mes2
                    ano = Right(_DNI.FechaExpedicion, 4)
                Else
                    Exit Sub
                End If

                ' Whichever of day or month matches the expiry is trusted and the other part is
                ' copied from the expiry, and the year is reconciled by
                ' ValidarAñoExpedicionConCaduc. Example: issue 14/03/2015 with expiry 15/03/2025
                ' has matching months, so the day becomes 15 and the ten-year gap keeps 2015,
                ' giving 15/03/2015.
                If (dia = dia2) Then ' estamos en el caso de CymE estamos seguro 
                    If (mes <> mes2) Then
                        mes = mes2
                    End If
                    ano = ValidarAñoExpedicionConCaduc(_DNI, ano, ano2)
                    _DNI.FechaExpedicion = ModFuncionesCadenas.DarFormatoFeccha(dia & mes & ano, True)
                    If Not IsDate(_DNI.FechaExpedicion) Then
                        _DNI.FechaExpedicionConfianza = 0
                    End If
                ElseIf (mes = mes2) Then
                    dia = dia2
                    ano = ValidarAñoExpedicionConCaduc(_DNI, ano, ano2)
                    _DNI.FechaExpedicion = ModFuncionesCadenas.DarFormatoFeccha(dia & mes & ano, True)
                    If Not IsDate(_DNI.FechaExpedicion) Then
                        _DNI.FechaExpedicionConfianza = 0
                    End If
                Else
                    ' Neither matches: day and month both come from the expiry, and a result equal
                    ' to the expiry itself is discarded, leaving the issue date empty at 0.
                    dia = dia2
                    mes = mes2
                    ano = ValidarAñoExpedicionConCaduc(_DNI, ano, ano2)
                    _DNI.FechaExpedicion = ModFuncionesCadenas.DarFormatoFeccha(dia & mes & ano, True)
                    If (IsDate(_DNI.FechaExpedicion)) Then
                        If (_DNI.FechaExpedicion = _DNI.FechaCaducidad) Then
                            _DNI.FechaExpedicion = ""
                            _DNI.FechaExpedicionConfianza = 0
                        End If
                    Else
                        _DNI.FechaExpedicionConfianza = 0
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the four-digit issue year to use from the read issue year and the expiry year,
    ''' setting FechaExpedicionConfianza to 100, 80 or 70 on some paths. Both strings need at least
    ''' four characters because digits are taken at fixed positions.
    ''' </summary>
    Public Function ValidarAñoExpedicionConCaduc(ByRef _DNI As ntnDocumentoIdentidad, ByVal añoExp As String, ByVal añoCad As String) As String
        Dim añoresultado As String = añoExp
        Dim dife As Integer
        ' Equal years are replaced by ten years before the expiry, e.g. 2025 and 2025 give 2015.
        If (añoCad = añoExp) Then
            añoresultado = (Val(añoCad) - 10).ToString
            ValidarAñoExpedicionConCaduc = añoresultado
            Exit Function
        End If
        ' A full gap of 10 or 5 years keeps the read year unchanged.
        dife = Val(añoCad) - Val(añoExp)
        If dife = 10 Or dife = 5 Then
            ValidarAñoExpedicionConCaduc = añoresultado
        Else
            ' Otherwise only the last two digits are compared, which tolerates a wrong century:
            ' read 2915 with expiry 2025 gives 25 - 15 = 10, so the year becomes 2015 at 100.
            dife = Val(añoCad.Substring(2, 2)) - (Val(añoExp.Substring(2, 2)))
            If dife = 10 Or dife = 5 Then
                añoresultado = añoCad.Substring(0, 2) & añoExp.Substring(2, 2)
                _DNI.FechaExpedicionConfianza = 100
                ValidarAñoExpedicionConCaduc = añoresultado
            Else
                ' A read century other than 19 or 20 takes the expiry's century, e.g. 7013 with
                ' expiry 2025 becomes 2013; if that is not before the current year, expiry minus
                ' ten is used instead. Confidence 80.
                If (Val(añoExp.Substring(0, 2)) > 20 Or Val(añoExp.Substring(0, 2)) < 19) Then ' estamos en el caso de CymE estamos seguro 
                    añoresultado = añoCad.Substring(0, 2) & añoExp.Substring(2, 2)
                    If (Val(añoresultado) >= Now.Year) Then
                        añoresultado = (Val(añoCad) - 10).ToString
                    End If
                    _DNI.FechaExpedicionConfianza = 80
                    ValidarAñoExpedicionConCaduc = añoresultado
                ElseIf (Val(añoExp) > Now.Year) Then
                    If Val(añoExp.Substring(3, 1)) > Val(añoCad.Substring(3, 1)) Then
                        añoresultado = "200" & añoExp.Substring(3, 1)
                    Else
                        añoresultado = (añoCad.Substring(0, 3) & añoExp.Substring(3, 1))
                    End If
                    _DNI.FechaExpedicionConfianza = 70
                    ValidarAñoExpedicionConCaduc = añoresultado
                Else
                    ' Anything else uses the two-digit gap: under 9 means five years, otherwise
                    ' ten, e.g. 2018 with 2025 (when 2018 is not after the current year) has gap 7
                    ' and gives 2020, with confidence left as it was.
                    If (dife < 9) Then
                        añoresultado = (Val(añoCad) - 5).ToString
                    Else
                        añoresultado = (Val(añoCad) - 10).ToString
                    End If
                    ValidarAñoExpedicionConCaduc = añoresultado
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the expiry from the issue date, mirroring ArreglarFechaExpConCaducidad; only a
    ''' non-empty expiry is touched, and both fields must hold at least 10 characters because they
    ''' are cut at fixed positions.
    ''' </summary>
    Public Sub ArreglarFechaCaducidadConExpedicion(ByRef _DNI As ntnDocumentoIdentidad)
        Dim FechaCadTemp As String = ""
        Dim FechaExpedTemp As String = ""
        Dim dia As String = ""
        Dim mes As String = ""
        Dim ano As String = ""

        Dim dia2 As String = ""
        Dim mes2 As String = ""
        Dim ano2 As String = ""

        If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) Then

            dia2 = _DNI.FechaExpedicion.Substring(0, 2)
            mes2 = _DNI.FechaExpedicion.Substring(3, 2)
            ano2 = _DNI.FechaExpedicion.Substring(6, 4)


            dia = _DNI.FechaCaducidad.Substring(0, 2)
            mes = _DNI.FechaCaducidad.Substring(3, 2)
            ano = _DNI.FechaCaducidad.Substring(6, 4)
            ' Day and month both match: the expiry year becomes the issue year plus ten
            ' (15/03/2015 gives 15/03/2025). Day only: the month comes from the issue date and the
            ' year is kept. Month only: the day is copied. Neither: day and month are both copied
            ' and the expiry year is kept.
            If (dia = dia2) Then
                If mes = mes2 Then
                    ano = (Val(ano2) + 10).ToString
                Else
                    mes = mes2
                End If
                _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(dia & mes & ano, True)
            ElseIf (mes = mes2) Then
                dia = dia2
                _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(dia & mes & ano, True)
                If Not IsDate(_DNI.FechaCaducidad) Then

                End If
            Else
                dia = dia2
                mes = mes2
                _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(dia & mes & ano, True)
                If Not IsDate(_DNI.FechaCaducidad) Then

                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' True only when the stored check digit is present, numeric and equal to the digit computed
    ''' from the current content of FechaCaducidadOCRB, so its result depends on whether that field
    ''' has already been overwritten with a formatted date.
    ''' </summary>
    Public Function DigitoControlFechaCadCorrecto(ByRef _DNI As ntnDocumentoIdentidad) As Boolean
        ' Comprobamos el digito de control de la fecha de Caducidad
        DigitoControlFechaCadCorrecto = False
        If Not String.IsNullOrEmpty(_DNI.digitoControl3FecCadOCRB) AndAlso IsNumeric(_DNI.digitoControl3FecCadOCRB) Then
            If CalcularDigitoControlCampoOCRB(_DNI.FechaCaducidadOCRB) = _DNI.digitoControl3FecCadOCRB Then DigitoControlFechaCadCorrecto = True ' el digito de control de la fecha de Caducidad coincide
        End If
    End Function

    Public Sub DecidirEntreFechasNacimientoPorDigitoControl(ByRef _DNI As ntnDocumentoIdentidad)
        ' Acts only when the birth-date check digit matches, computed before FechaNacimientoOCRB
        ' is replaced by its formatted form; confidence becomes 100 only if the result parses and
        ' otherwise keeps its earlier value.
        If DigitoControlFechaNacCorrecto(_DNI) Then
            _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaNacimientoOCRB, True)
            _DNI.FechaNacimiento = _DNI.FechaNacimientoOCRB
            If IsDate(_DNI.FechaNacimiento) Then
                _DNI.FechaNacimientoConfianza = 100
            End If
        End If
    End Sub

    ''' <summary>
    ''' Esta función decide entre la fecha de nacimiento de la cara A y la cara b. Introduce el resultado en _DNI.FechaNacimiento 
    ''' </summary>

    Public Sub DecidirEntreFechasNacimiento(ByRef _DNI As ntnDocumentoIdentidad)
        Dim FechaCadTemp As String = ""
        Dim FechaCadOCRBTemp As String = ""
        Dim confianzaFechaCad As Integer

        ' Both birth dates present: formatted copies are compared, and a match is taken at 100.
        If Not String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) And Not String.IsNullOrEmpty(_DNI.FechaNacimientoOCRB) Then
            ' Fecha de nacimiento Ocrb
            FechaCadOCRBTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaNacimientoOCRB, True)
            ' Fecha de nacimiento CaraA
            FechaCadTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaNacimientoCaraA, True)
            If IsDate(FechaCadTemp) And IsDate(FechaCadOCRBTemp) Then ' todo bien
                If (FechaCadTemp = FechaCadOCRBTemp) Then ' fechas iguales ,son correctas
                    _DNI.FechaNacimiento = FechaCadTemp
                    _DNI.FechaNacimientoConfianza = 100
                    Exit Sub

                Else 'fechas distintas hay error en alguna
                    ' They differ: a matching OCRB check digit settles it, after
                    ' ValidarFechaNacPorAño corrects an impossible year.
                    If DigitoControlFechaNacCorrecto(_DNI) Then ' digito de fecha OCRB correcto
                        ' Comprobamos el año de la fecha de nacimiento 
                        _DNI.FechaNacimiento = ValidarFechaNacPorAño(FechaCadOCRBTemp)
                        _DNI.FechaNacimientoConfianza = 100
                        Exit Sub
                    Else
                        ' When ProcesarUnaSolaCara is set, a date already rated 75 on an
                        ' eDNI30CaraA front side yields to the OCRB value at 90.
                        If ProcesarUnaSolaCara Then
                            If _DNI.FechaNacimientoConfianza = 75 AndAlso _DNI.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNI30CaraA Then
                                _DNI.FechaNacimiento = ValidarFechaNacPorAño(FechaCadOCRBTemp)
                                _DNI.FechaNacimientoConfianza = 90
                                Exit Sub
                            End If
                        End If

                        'PASO 1 ComprobAMOS SI LA FECHA OCRB es valida
                        Dim TFechaCad As Date
                        Dim TFechaCadOCRB As Date
                        ' The front-side date is parsed here, into the variable named for OCRB; if
                        ' it lies after today it cannot be a birth date, so the OCRB value wins at
                        ' 100.
                        Date.TryParse(FechaCadTemp, TFechaCadOCRB)
                        If DateDiff(DateInterval.Day, TFechaCadOCRB, DateTime.Today) < 0 Then
                            _DNI.FechaNacimiento = ValidarFechaNacPorAño(FechaCadOCRBTemp)
                            _DNI.FechaNacimientoConfianza = 100
                            Exit Sub
                        End If
                        'SI todo va bien quiere decir que la cara A tiene algún error. Y la fecha bien es la de OCRB
                        FechaCadTemp = ValidarFechaNacPorAño(FechaCadTemp)
                        ' The year-corrected front-side date is kept at 90 unless it is at least
                        ' 70 years old, an OCRB expiry exists that is not 01/01/9999, and the OCRB
                        ' birth date is later; only then is OCRB taken at 90. Front 12/05/1925
                        ' against OCRB 12/05/1985 with an ordinary expiry gives the OCRB date.
                        Date.TryParse(FechaCadTemp, TFechaCadOCRB)
                        Date.TryParse(FechaCadOCRBTemp, TFechaCad)
                        If DateDiff(DateInterval.Year, TFechaCadOCRB, DateTime.Today) < 70 OrElse String.IsNullOrEmpty(_DNI.FechaCaducidadOCRB) OrElse _DNI.FechaCaducidadOCRB = "01/01/9999" OrElse IsNothing(TFechaCad) OrElse DateDiff(DateInterval.Day, TFechaCadOCRB, TFechaCad) <= 0 Then 'todo está mal
                            _DNI.FechaNacimiento = FechaCadTemp
                            _DNI.FechaNacimientoConfianza = 90
                            Exit Sub
                        Else
                            _DNI.FechaNacimiento = ValidarFechaNacPorAño(FechaCadOCRBTemp)
                            _DNI.FechaNacimientoConfianza = 90
                            Exit Sub
                        End If
                    End If
                End If
            Else
                ' Not both are dates: a parsable OCRB value is preferred (100 with a matching
                ' check digit, else 90), then the front side at 90.
                If IsDate(FechaCadOCRBTemp) Then
                    _DNI.FechaNacimiento = ValidarFechaNacPorAño(FechaCadOCRBTemp)
                    If DigitoControlFechaNacCorrecto(_DNI) Then
                        _DNI.FechaNacimientoConfianza = 100
                    Else
                        _DNI.FechaNacimientoConfianza = 90
                    End If
                    Exit Sub

                ElseIf IsDate(FechaCadTemp) Then
                    FechaCadTemp = ValidarFechaNacPorAño(FechaCadTemp)
                    _DNI.FechaNacimiento = FechaCadTemp
                    _DNI.FechaNacimientoConfianza = 90
                Else
                    ' A day of "00" becomes "06"; the date is kept at confidence 0 whether or not it
                    ' then parses.
                    If FechaCadTemp.Substring(0, 2) = "00" Then FechaCadTemp = "06" & FechaCadTemp.Substring(2, FechaCadTemp.Length - 2)
                    _DNI.FechaNacimiento = FechaCadTemp
                    _DNI.FechaNacimientoConfianza = 0
                End If
            End If
            Exit Sub
        ElseIf Not String.IsNullOrEmpty(_DNI.FechaNacimientoOCRB) Then
            ' Fecha de nacimiento Ocrb
            FechaCadOCRBTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaNacimientoOCRB, True)
            ' Only OCRB present: the year-corrected text is stored before any check, so
            ' FechaNacimiento is filled even when its confidence ends at 0.
            _DNI.FechaNacimiento = ValidarFechaNacPorAño(FechaCadOCRBTemp)
            If DigitoControlFechaNacCorrecto(_DNI) Then
                'Digito de fecha OCRB correcto
                _DNI.FechaNacimientoConfianza = 100
                Exit Sub
            ElseIf IsDate(FechaCadOCRBTemp) Then
                ' With a printed expiry that is not PERMANENTE, a birth date more than 70 years
                ' back is rated 25; otherwise 90.
                If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso _DNI.FechaCaducidad <> "PERMANENTE" Then

                    If DateDiff(DateInterval.Year, DateTime.Parse(FechaCadOCRBTemp), DateTime.Parse(Now)) > 70 Then
                        _DNI.FechaNacimientoConfianza = 25
                        Exit Sub
                    Else
                        _DNI.FechaNacimientoConfianza = 90
                        Exit Sub
                    End If
                Else
                    _DNI.FechaNacimientoConfianza = 90
                    Exit Sub
                End If
            Else
                _DNI.FechaNacimientoConfianza = 0
                Exit Sub
            End If
        ElseIf Not String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) Then
            ' Fecha de nacimiento
            ' fechas en formato , pero no en fecha 6/
            FechaCadTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaNacimientoCaraA, True)

            ' Only the front side present: a valid date keeps a confidence of 75 already set and
            ' otherwise gets 90.
            If IsDate(FechaCadTemp) Then
                FechaCadTemp = ValidarFechaNacPorAño(FechaCadTemp)
                _DNI.FechaNacimiento = FechaCadTemp
                If _DNI.FechaNacimientoConfianza <> 75 Then
                    _DNI.FechaNacimientoConfianza = 90
                End If
                Exit Sub
            Else ' Segunda validación. Problema fechas fuera de rango . Tipo 9 de agosto de 2001
                ' Second try after ModFuncionesCadenas.ArreglarPosibleNumero; a success is rated
                ' 75, the value the branch above leaves untouched.
                FechaCadTemp = ModFuncionesCadenas.DarFormatoFeccha(ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.FechaNacimientoCaraA), True)
                If IsDate(FechaCadTemp) Then
                    FechaCadTemp = ValidarFechaNacPorAño(FechaCadTemp)
                    _DNI.FechaNacimiento = FechaCadTemp
                    _DNI.FechaNacimientoConfianza = 75
                Else
                    _DNI.FechaNacimiento = FechaCadTemp
                    _DNI.FechaNacimientoConfianza = 0
                End If
                Exit Sub
            End If
        Else
            _DNI.FechaNacimiento = String.Empty
            _DNI.FechaNacimientoConfianza = 0
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Esta función decide entre la fecha de caducidad. Introduce el resultado en _DNI.FechaCaducidad 
    ''' </summary>

    Public Sub DecidirEntreFechasCaducidad(ByRef _DNI As ntnDocumentoIdentidad)
        Dim FechaCadTemp As String = ""
        Dim FechaCadOCRBTemp As String = ""
        Dim confianzaFechaCad As Integer


        ' Both expiries present: matching formatted values give 100; otherwise a matching OCRB
        ' check digit picks OCRB at 100, and failing that the printed value is kept at 90. If only
        ' one parses, OCRB is preferred.
        If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) And Not String.IsNullOrEmpty(_DNI.FechaCaducidadOCRB) Then
            ' Fecha de caducidad
            FechaCadOCRBTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)
            FechaCadTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)
            If (IsDate(FechaCadTemp) And IsDate(FechaCadOCRBTemp)) Then
                If FechaCadTemp = FechaCadOCRBTemp Then ' fechas iguales  correcta
                    _DNI.FechaCaducidad = FechaCadTemp
                    _DNI.FechaCaducidadConfianza = 100
                ElseIf DigitoControlFechaCadCorrecto(_DNI) Then ' digito de fecha OCRB correcto. Ocrb correcta
                    _DNI.FechaCaducidad = FechaCadOCRBTemp
                    _DNI.FechaCaducidadConfianza = 100
                Else
                    _DNI.FechaCaducidad = FechaCadTemp
                    _DNI.FechaCaducidadConfianza = 90
                End If
            Else
                If IsDate(FechaCadOCRBTemp) Then
                    _DNI.FechaCaducidad = FechaCadOCRBTemp
                    If DigitoControlFechaCadCorrecto(_DNI) Then
                        _DNI.FechaCaducidadConfianza = 100
                    Else
                        _DNI.FechaCaducidadConfianza = 90
                    End If
                ElseIf IsDate(FechaCadTemp) Then
                    _DNI.FechaCaducidad = FechaCadTemp
                    _DNI.FechaCaducidadConfianza = 90
                Else
                    ' Neither parses: the formatted printed text is still stored, at confidence 0.
                    _DNI.FechaCaducidad = FechaCadTemp
                    _DNI.FechaCaducidadConfianza = 0
                End If
            End If
        ElseIf Not String.IsNullOrEmpty(_DNI.FechaCaducidadOCRB) Then
            ' Fecha de caducidad OCR
            FechaCadOCRBTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)
            ' Only OCRB: its formatted text is stored, and a matching check digit gives 100 even
            ' if that text does not parse.
            _DNI.FechaCaducidad = FechaCadOCRBTemp
            If DigitoControlFechaCadCorrecto(_DNI) Then

                'Digito de fecha OCRB correcto
                _DNI.FechaCaducidadConfianza = 100
            Else
                If IsDate(FechaCadOCRBTemp) Then
                    _DNI.FechaCaducidadConfianza = 75
                Else
                    _DNI.FechaCaducidadConfianza = 0
                End If
            End If
        ElseIf Not String.IsNullOrEmpty(_DNI.FechaCaducidad) Then
            FechaCadTemp = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)
            ' Fecha de caducidad
            If IsDate(FechaCadTemp) Then
                _DNI.FechaCaducidad = FechaCadTemp
                _DNI.FechaCaducidadConfianza = 75
            Else
                _DNI.FechaCaducidad = FechaCadTemp
                _DNI.FechaCaducidadConfianza = 0
            End If
        Else
            _DNI.FechaCaducidadConfianza = 0
        End If

        ' A parsed 10-character expiry with a year before 1990 gets century 20 while keeping its
        ' last two digits: 15/03/1925 becomes 15/03/2025.
        If (Not String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso _DNI.FechaCaducidad.Length = 10 AndAlso IsDate(_DNI.FechaCaducidad)) Then
            If (Year(_DNI.FechaCaducidad) < 1990) Then
                _DNI.FechaCaducidad = _DNI.FechaCaducidad.Substring(0, 6) & "20" & Right(_DNI.FechaCaducidad, 2)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Comprobamos el digito de control de la fecha de Nacimiento
    ''' </summary>

    Public Function DigitoControlFechaNacCorrecto(ByRef _DNI As ntnDocumentoIdentidad) As Boolean
        Dim DigitoNuevo As Integer
        DigitoControlFechaNacCorrecto = False
        ' Same test as DigitoControlFechaCadCorrecto for the birth date, using
        ' digitoControl2FecNacOCRB and the current text of FechaNacimientoOCRB.
        If Not String.IsNullOrEmpty(_DNI.digitoControl2FecNacOCRB) AndAlso IsNumeric(_DNI.digitoControl2FecNacOCRB) Then
            DigitoNuevo = CalcularDigitoControlCampoOCRB(_DNI.FechaNacimientoOCRB)
            If DigitoNuevo = _DNI.digitoControl2FecNacOCRB Then ' el digito de control de la fecha de nacimiento coincide
                DigitoControlFechaNacCorrecto = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Validamos que la fecha de nacimiento concuerde con el año de nacimiento
    ''' </summary>

    Public Function ValidarFechaNacPorAño(sfech As String) As String
        ' Text under 8 characters is returned as is; otherwise the last four characters are read
        ' as the year and the result is the first six characters plus the corrected year.
        Dim sfechResu As String = sfech
        If (sfech.Length < 8) Then
            ValidarFechaNacPorAño = sfechResu
            Exit Function
        End If
        Dim ano = Right(sfech, 4)
        ' For a year after the current one whose first digit is higher than the current year's,
        ' the second digit picks the century (9 gives 19, 8 gives 18, 0 gives 20, any other 19),
        ' so 12/05/3985 gives 12/05/1985; with the same first digit the century becomes 19, so
        ' 2085 gives 1985.
        If Val(ano) > Now.Year Then
            If (Left(ano, 1)) > (Left(Now.Year.ToString, 1)) Then
                If ano.Substring(1, 1) = "9" Then
                    ano = "19" & Right(ano, 2)
                ElseIf ano.Substring(1, 1) = "8" Then
                    ano = "18" & Right(ano, 2)
                ElseIf ano.Substring(1, 1) = "0" Then
                    ano = "20" & Right(ano, 2)
                Else
                    ano = "19" & Right(ano, 2)
                End If
            Else
                ano = "19" & Right(ano, 2)
            End If

        ElseIf Val(ano) < 1880 Then
            ' A year below 1880 also becomes 19 plus its last two digits. Val stops at the first
            ' non-digit, so 12/05/85 reads 5/85 as 5 and yields 12/05/1985.
            ano = "19" & Right(ano, 2)
        End If
        sfechResu = sfech.Substring(0, 6) & ano
        ValidarFechaNacPorAño = sfechResu
    End Function

    Public Sub ArreglarFechaExpConCaducidadyNacimiento(ByRef _DNI As ntnDocumentoIdentidad)
        ' Birth and expiry must both parse or DateTime.Parse throws. More than 23 years between
        ' them means ten years back, otherwise five unless that lands after today, then ten: born
        ' 1990 with expiry 2020 is 30 years, giving issue year 2010.
        If DateDiff(DateInterval.Year, DateTime.Parse(_DNI.FechaNacimiento), DateTime.Parse(_DNI.FechaCaducidad)) > 23 Then
            _DNI.FechaExpedicion = _DNI.FechaCaducidad.Substring(0, 6) & Val(Right(_DNI.FechaCaducidad, 4) - 10).ToString
        Else
            _DNI.FechaExpedicion = _DNI.FechaCaducidad.Substring(0, 6) & Val(Right(_DNI.FechaCaducidad, 4) - 5).ToString
            If DateDiff(DateInterval.Day, DateTime.Parse(_DNI.FechaExpedicion), DateTime.Today) < 0 Then ' es una fecha del futuro
                _DNI.FechaExpedicion = _DNI.FechaCaducidad.Substring(0, 6) & Val(Right(_DNI.FechaCaducidad, 4) - 10).ToString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Buscamos fechas no validas para asignarles un valor correcto
    ''' </summary>

    Public Sub LimpiarFechasNoValidas(ByRef _DNI As ntnDocumentoIdentidad)

        ' Unparsable expiry text is repaired: PERMANENTE becomes 01/01/9999 on eDNI40 and
        ' 31/12/9999 otherwise; a leading 9 is retried as 0 (90) and a leading 7 as 1 (85), so
        ' 95/03/2025 becomes 05/03/2025; anything else, or a retry that still fails, is cleared at
        ' 0.
        If (Not String.IsNullOrEmpty(_DNI.FechaCaducidad)) Then
            If Not IsDate(ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)) Then
                If _DNI.FechaCaducidad = "PERMANENTE" Then
                    If _DNI.TipoDeDocumento = ntnTipoDocumento.eDNI40 Then
                        _DNI.FechaCaducidad = "01/01/9999"
                    Else
                        _DNI.FechaCaducidad = "31/12/9999"
                    End If

                ElseIf (_DNI.FechaCaducidad.Substring(0, 1) = "9") Then
                    _DNI.FechaCaducidad = "0" & _DNI.FechaCaducidad.Substring(1, _DNI.FechaCaducidad.Length - 1)
                    If Not IsDate(_DNI.FechaCaducidad) Then
                        _DNI.FechaCaducidad = ""
                        _DNI.FechaCaducidadConfianza = 0
                    Else
                        _DNI.FechaCaducidadConfianza = 90
                    End If
                ElseIf (_DNI.FechaCaducidad.Substring(0, 1) = "7") Then
                    _DNI.FechaCaducidad = "1" & _DNI.FechaCaducidad.Substring(1, _DNI.FechaCaducidad.Length - 1)
                    If Not IsDate(_DNI.FechaCaducidad) Then
                        _DNI.FechaCaducidad = ""
                        _DNI.FechaCaducidadConfianza = 0
                    Else
                        _DNI.FechaCaducidadConfianza = 85
                    End If
                Else
                    _DNI.FechaCaducidad = ""
                    _DNI.FechaCaducidadConfianza = 0
                End If
            End If
        End If

        ' Nothing becomes empty and unparsable text is cleared, both at 0. An empty string reaches
        ' the Else, where TryParse fails and leaves the default Date, which is never after today,
        ' so it stays empty.
        If IsNothing(_DNI.FechaNacimiento) Then
            _DNI.FechaNacimiento = ""
            _DNI.FechaNacimientoConfianza = 0
        ElseIf (Not String.IsNullOrEmpty(_DNI.FechaNacimiento) AndAlso Not IsDate(_DNI.FechaNacimiento)) Then
            _DNI.FechaNacimiento = ""
            _DNI.FechaNacimientoConfianza = 0
        Else
            Dim tFechaNac As Date
            Date.TryParse(_DNI.FechaNacimiento, tFechaNac)
            ' A birth date after today keeps day and month, gets century 19 and confidence 0:
            ' 12/05/2085 becomes 12/05/1985.
            If DateDiff(DateInterval.Day, tFechaNac, DateTime.Today) < 0 Then ' es una fecha del futuro
                _DNI.FechaNacimientoConfianza = 0
                _DNI.FechaNacimiento = _DNI.FechaNacimiento.Substring(0, 6) & "19" & _DNI.FechaNacimiento.Substring(8, 2)
            End If
        End If


        If Not String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
            ' An issue date whose formatted text does not parse is cleared; this is the last
            ' block, so Exit Sub skips nothing further.
            If Not IsDate(ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaExpedicion, True)) Then
                _DNI.FechaExpedicion = ""
                _DNI.FechaExpedicionConfianza = 0
                Exit Sub
            End If

            Dim tFechaCad As Date
            Date.TryParse(_DNI.FechaExpedicion, tFechaCad)
            If (DateDiff(DateInterval.Day, tFechaCad, DateTime.Today) < 0) Then ' es una fecha del futuro
                _DNI.FechaExpedicionConfianza = 0
                ' A future issue date goes to confidence 0 and is rebuilt from the year digits at
                ' index 6 to 8. First digit above 2 and second above 1: the third digit picks 19
                ' or 20, so 15/03/9985 becomes 15/03/1985. Second digit 0 or 1: only the first
                ' becomes 2, so 15/03/3015 becomes 15/03/2015. First digit 0 to 2: cleared.
                If Val(_DNI.FechaExpedicion.Chars(6)) > 2 Then
                    If Val(_DNI.FechaExpedicion.Chars(7)) > 1 Then
                        If Val(_DNI.FechaExpedicion.Chars(8)) > 1 Then
                            _DNI.FechaExpedicion = _DNI.FechaExpedicion.Substring(0, 6) & "19" & _DNI.FechaExpedicion.Substring(8, 2)
                        Else
                            _DNI.FechaExpedicion = _DNI.FechaExpedicion.Substring(0, 6) & "20" & _DNI.FechaExpedicion.Substring(8, 2)
                        End If
                    Else
                        _DNI.FechaExpedicion = _DNI.FechaExpedicion.Substring(0, 6) & "2" & _DNI.FechaExpedicion.Substring(7, 3)
                    End If
                Else
                    _DNI.FechaExpedicion = ""
                    _DNI.FechaExpedicionConfianza = 0
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Que cojones hacemos con los problemas del 4 Cuando se lee 04 y un problema del 1. Esto si ya se a solucionado la expedicion y caducidad
    ''' </summary>

    Public Function SolucionarProblemadelCuatro(strFecha As String) As String

        ' Caso 1 ) Fecha de expedición. Cuando hay Fecha de expedición y Caducidad
        'Caso 2) Solucionar formato fecha, tipo 28/04/2001 -----> 41
        If String.IsNullOrEmpty(strFecha) Then Return strFecha

        ' Null or empty returns at once. Text longer than 8 has a 41 pair at index 2, then one at
        ' index 4, replaced by a single 0; length is rechecked because each replacement removes a
        ' character, so 2841/2001 becomes 280/2001.
        If strFecha.Length > 8 Then
            If strFecha.Substring(2, 2) = "41" Then
                strFecha = strFecha.Substring(0, 2) & "0" & strFecha.Substring(4, strFecha.Length - 4)
            End If
            If strFecha.Length > 8 Then
                If strFecha.Substring(4, 2) = "41" Then
                    strFecha = strFecha.Substring(0, 4) & "0" & strFecha.Substring(6, strFecha.Length - 6)
                End If
            End If
        ElseIf (strFecha.Length >= 6) Then
            ' Text of 6 to 8 characters that is numeric, or 6 characters numeric after
            ' ArreglarPosibleNumero, has a 4 at index 2 and at index 4 turned into 1: 284201
            ' becomes 281201.
            If IsNumeric(strFecha) OrElse (strFecha.Length = 6 And IsNumeric(ModFuncionesCadenas.ArreglarPosibleNumero(strFecha))) Then
                If strFecha.Substring(2, 1) = "4" Then
                    strFecha = strFecha.Substring(0, 2) & "1" & strFecha.Substring(3, strFecha.Length - 3)
                End If
                If strFecha.Substring(4, 1) = "4" Then
                    strFecha = strFecha.Substring(0, 4) & "1" & strFecha.Substring(5, strFecha.Length - 5)
                End If
            End If
        End If

        Return strFecha
    End Function

    ''' <summary>
    ''' sOLO PORQUE SUELE ESTAR AL REVÉS EN ALGUNOS
    ''' </summary>

    Public Sub AsignarFechasConfianza(ByRef _DNI As ntnDocumentoIdentidad)
        ' Only confidences still at 0 are reassigned. A parsable expiry whose year starts with a
        ' digit above 2 has that digit replaced by 2 and gets 87 (15/03/3025 becomes 15/03/2025);
        ' a year starting 0 to 2 gets 100; empty or unparsable stays 0.
        If _DNI.FechaCaducidadConfianza = 0 Then
            If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) Then
                If IsDate(_DNI.FechaCaducidad) Then
                    If CInt(Val(_DNI.FechaCaducidad.Substring(6, 1))) > 2 Then 'le asignamos una confianza menor que la correcta:
                        _DNI.FechaCaducidadConfianza = 87
                        _DNI.FechaCaducidad = _DNI.FechaCaducidad.Substring(0, 6) & "2" & _DNI.FechaCaducidad.Substring(7, 3)
                    Else
                        _DNI.FechaCaducidadConfianza = 100
                    End If
                Else
                    _DNI.FechaCaducidadConfianza = 0
                End If
            Else
                _DNI.FechaCaducidadConfianza = 0
            End If
        End If

        ' Same rule for the issue date, again reading the year's first digit at index 6.
        If _DNI.FechaExpedicionConfianza = 0 Then
            If Not String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
                If IsDate(_DNI.FechaExpedicion) Then
                    If CInt(Val(_DNI.FechaExpedicion.Substring(6, 1))) > 2 Then
                        _DNI.FechaExpedicionConfianza = 87
                        _DNI.FechaExpedicion = _DNI.FechaExpedicion.Substring(0, 6) & "2" & _DNI.FechaExpedicion.Substring(7, 3)
                    Else
                        _DNI.FechaExpedicionConfianza = 100
                    End If
                Else
                    _DNI.FechaExpedicionConfianza = 0
                End If
            Else
                _DNI.FechaExpedicionConfianza = 0
            End If
        End If

        ' A parsable birth date still at 0 is raised to 100 with no year check.
        If _DNI.FechaNacimientoConfianza = 0 Then
            If Not String.IsNullOrEmpty(_DNI.FechaNacimiento) Then
                If IsDate(_DNI.FechaNacimiento) Then

                    _DNI.FechaNacimientoConfianza = 100
                Else
                    _DNI.FechaNacimientoConfianza = 0
                End If
            Else
                _DNI.FechaNacimientoConfianza = 0
            End If
        End If
    End Sub


    Public Sub ArreglarFechaExpConCaducidadyNacimientoedni30(ByRef _DNI As ntnDocumentoIdentidad)
        ' An expiry of 01/01/9999 clears the issue date; otherwise birth and expiry must parse.
        ' The holder's age today picks the offset: under 5 years gives two years before expiry,
        ' under 30 gives five, otherwise ten, e.g. age 3 with expiry 2030 gives 2028. A result
        ' after today falls back to ten.
        If _DNI.FechaCaducidad = "01/01/9999" Then
            _DNI.FechaExpedicion = ""
            Exit Sub
        End If


        If DateDiff(DateInterval.Year, DateTime.Parse(_DNI.FechaNacimiento), DateTime.Today) < 5 Then
            _DNI.FechaExpedicion = _DNI.FechaCaducidad.Substring(0, 6) & Val(Right(_DNI.FechaCaducidad, 4) - 2).ToString
        ElseIf DateDiff(DateInterval.Year, DateTime.Parse(_DNI.FechaNacimiento), DateTime.Today) < 30 Then
            _DNI.FechaExpedicion = _DNI.FechaCaducidad.Substring(0, 6) & Val(Right(_DNI.FechaCaducidad, 4) - 5).ToString
        Else
            _DNI.FechaExpedicion = _DNI.FechaCaducidad.Substring(0, 6) & Val(Right(_DNI.FechaCaducidad, 4) - 10).ToString
        End If

        If DateDiff(DateInterval.Day, DateTime.Parse(_DNI.FechaExpedicion), DateTime.Today) < 0 Then ' es una fecha del futuro
            _DNI.FechaExpedicion = _DNI.FechaCaducidad.Substring(0, 6) & Val(Right(_DNI.FechaCaducidad, 4) - 10).ToString
        End If
    End Sub


    ''' <summary>
    ''' Determinamos el tipo de extranjero y la fecha de expedición
    ''' Cuando no viene la fecha de expedición en el DNI extranjero
    ''' </summary>

    Public Sub CalcularFechaExpedicionExtranjeros(ByRef _DNI As ntnDocumentoIdentidad)
        ' Fills the issue date of foreign documents by issuing country code: most codes subtract a
        ' fixed number of years from the expiry (10, 5, 3 or 15), one group subtracts ten years
        ' and adds a day, NLD goes by age, and BEL only for the minors' card type. Other codes
        ' leave the issue date as it is.
        Dim pais As String = _DNI.CodigoPaisEmisor
        Select Case pais
            Case "POL", "LTU", "HUN", "SVN", "SVK", "CZE", "BGR", "AUT", "PRY"

                CalcularFechaExpedicionXannosMenos(_DNI, 10)

            Case "CHE", "PAK", "GTM", "DEU"

                CalcularFechaExpedicion10annosMas1dia(_DNI)

            Case "SWE", "FIN", "EST"

                CalcularFechaExpedicionXannosMenos(_DNI, 5)

            Case "NLD"
                ArreglarFechaExpConCaducidadyNacimientoedni30(_DNI)

            Case "BEL"
                If _DNI.TipoDeDocumentoReverso = DeteccionTipos.ntnTipoCarasDocumento.IDBelgicaMenoresCaraB OrElse _DNI.TipoDeDocumentoAnverso = DeteccionTipos.ntnTipoCarasDocumento.IDBelgicaMenoresCaraB Then
                    CalcularFechaExpedicionXannosMenos(_DNI, 3)

                End If

            Case "ARG"
                CalcularFechaExpedicionXannosMenos(_DNI, 15)
        End Select

    End Sub

    Public Sub CalcularFechaExpedicion10annosMas1dia(ByRef _DNI As ntnDocumentoIdentidad)
        'Determinamos la fecha de expedición para diversos extranjeros
        Dim FechaCaducidadConvertida As DateTime

        ' Runs only when the expiry parses: 15/03/2025 gives 16/03/2015, and a 29/02/2024 expiry
        ' first moves to 28/02/2014 because 2014 has no 29 February, so adding the day gives
        ' 01/03/2014.
        If (Not String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso DateTime.TryParse(_DNI.FechaCaducidad, FechaCaducidadConvertida)) Then
            ' ToShortDateString formats with the current culture, so this text follows the
            ' machine's date settings rather than the fixed dd/MM/yyyy layout built elsewhere.
            _DNI.FechaExpedicion = DateAdd(DateInterval.Day, 1, DateAdd(DateInterval.Year, -10, FechaCaducidadConvertida)).ToShortDateString
        End If
    End Sub

    Public Sub CalcularFechaExpedicionXannosMenos(ByRef _DNI As ntnDocumentoIdentidad, intNumeroAnnos As Integer)
        'Determinamos la fecha de expedición para diversos extranjeros
        Dim FechaCaducidadConvertida As DateTime

        ' Subtracts intNumeroAnnos years when the expiry parses; a 29/02 expiry moves to 28/02
        ' when the target year has none, and the output again uses the culture's short date
        ' format.
        If (Not String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso DateTime.TryParse(_DNI.FechaCaducidad, FechaCaducidadConvertida)) Then
            _DNI.FechaExpedicion = DateAdd(DateInterval.Year, 0 - intNumeroAnnos, FechaCaducidadConvertida).ToShortDateString
        End If
    End Sub

    Public Function SolucionarProblemaContrabarraFechasLongitud10(strFecha As String) As String
        'Solucionamos el problema de que no hay barras en fechas como 180519709 -----18/05/1970, 
        Dim Fecha As String = strFecha

        ' Only 9- and 10-character input is reshaped; shorter or empty input is returned
        ' unchanged.
        If (String.IsNullOrEmpty(strFecha) OrElse Fecha.Length < 9) Then Return Fecha
        ' Ten characters: whatever sits at index 2 and 5 becomes a slash, so 18-05-1970 becomes
        ' 18/05/1970.
        If Fecha.Length = 10 Then
            Fecha = strFecha.Substring(0, 2) & "/" & strFecha.Substring(3, 2) & "/" & Right(strFecha, 4)
        End If
        ' Nine characters with no slash are read as ddMMyyyy plus one extra character, which is
        ' dropped: 180519709 becomes 18/05/1970. The result is 10 long, so the next test, which
        ' checks the length of Fecha, skips it.
        If Fecha.Length = 9 AndAlso Not strFecha.Contains("/") Then
            Fecha = strFecha.Substring(0, 2) & "/" & strFecha.Substring(2, 2) & "/" & strFecha.Substring(4, 4)
        End If
        ' Nine characters with a slash at index 2 keep the characters at 0-1 and 3-4 and take the
        ' last four as year, except that a year starting with 5 becomes 1 plus its last three
        ' digits; a slash elsewhere splits at 2 and 4, so 0518/9709 becomes 05/18/9709.
        If Fecha.Length = 9 AndAlso strFecha.Contains("/") Then
            ' Puede ser 0518/9709 o bien 8/5/1970
            If strFecha.IndexOf("/") = 2 Then
                ' Fecha  de tipo  8/5/2017
                If Left(Right(strFecha, 4), 1) = 5 Then
                    Fecha = strFecha.Substring(0, 2) & "/" & strFecha.Substring(3, 2) & "/1" & Right(strFecha, 3)
                Else
                    Fecha = strFecha.Substring(0, 2) & "/" & strFecha.Substring(3, 2) & "/" & Right(strFecha, 4)
                End If

            Else
                ' Fecha de tipo 0518/9709
                Fecha = strFecha.Substring(0, 2) & "/" & strFecha.Substring(2, 2) & "/" & Right(strFecha, 4)
            End If
        End If
        ' Every 00/ becomes 08/ when the first one is not at the very start: 18/00/1970 becomes
        ' 18/08/1970, while 00/05/1970 is left alone.
        If Fecha.IndexOf("00/") > 0 Then Fecha = Fecha.Replace("00/", "08/")
        Return Fecha
    End Function
End Module
