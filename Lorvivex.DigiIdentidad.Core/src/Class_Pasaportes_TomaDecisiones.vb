' Turns the raw OCR readings of a passport, held in one ntnDocumentoIdentidad, into decided field
' values with confidence scores, and edits that object in place. TomaDecisiones is the entry
' point. It runs the shared name and sex deciders, resolves nationality and issuing country, and
' normalises names and the document number according to the issuing country. It then scores the
' number and the dates against their read check digits. The private helpers work only through the
' _DNI field set by the constructor, so the order of calls inside TomaDecisiones matters.
' DecidirMejoresCamposPasaporte then merges a second reading into the first, field by field,
' keeping the higher score.
Imports Lorvivex.DigiIdentidad.Comun

Class Class_Pasaportes_TomaDecisiones
    ''' <summary>
    ''' The document being decided. Every method reads and overwrites its fields directly, so the
    ''' caller sees the changes on the object it passed in.
    ''' </summary>
    Private WithEvents _DNI As ntnDocumentoIdentidad

    ''' <summary>
    ''' The parameter is untyped, so the argument is converted to ntnDocumentoIdentidad when it is
    ''' assigned. It must be set before any other method is called.
    ''' </summary>
    Public Sub New(ByVal DNI)
        _DNI = DNI
    End Sub

    ''' <summary>
    ''' Always returns Codigo = Correcto. The decided values and their confidences are written onto
    ''' _DNI rather than returned.
    ''' </summary>
    Public Function TomaDecisiones() As Resultado

        Dim _Resultado As New Resultado
        _Resultado.Codigo = EResultado.Correcto
        ' From here on, any runtime error is skipped and execution resumes at the following
        ' statement. An example is Substring on a number too short for its slice. One failed step
        ' leaves its field as it was, and the remaining steps still run.
        On Error Resume Next

        'Decidimos Camposantes que nada
        ModTomaDecisionesGeneral.DecidirNombrePropio(_DNI)
        ModTomaDecisionesGeneral.DecidirApellidoPrimero(_DNI)
        ModTomaDecisionesGeneral.DecidirApellidoSegundo(_DNI)
        ModTomaDecisionesGeneral.DecidirSexo(_DNI)

        _DNI.NombrePadresConfianza = 0

        ' The working number starts as the raw OCR-B reading. The issuer cases below may reshape
        ' it, and the scoring after the Select checks the result.
        _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB


        ' Nationality and issuer must be decided before the name cleanup and the Select, because
        ' both branch on CodigoPaisEmisor. The reconciliation call goes last because it fills one
        ' code from the other.
        DedicirCodigoPaisNacionalidad()
        Me.DedicirCodigoPaisEmisor()
        Me.DedicirCodigoPaisEmisorNacionalidad()

        If Not _DNI.CodigoPaisEmisor = "ESP" Then ' A pesar de ser Mrz de prioridad no lee la IVI como una M   
            ' Outside Spanish passports, Ñ is folded to N in every name field and in its Bis copy.
            _DNI.NombreApellidoPrimero = _DNI.NombreApellidoPrimero.Replace("Ñ", "N")
            _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoPrimeroBis.Replace("Ñ", "N")
            _DNI.NombreApellidoSegundo = _DNI.NombreApellidoSegundo.Replace("Ñ", "N")
            _DNI.NombreApellidoSegundoBis = _DNI.NombreApellidoSegundoBis.Replace("Ñ", "N")
            _DNI.NombrePropio = _DNI.NombrePropio.Replace("Ñ", "N")
            _DNI.NombrePropioBis = _DNI.NombrePropioBis.Replace("Ñ", "N")

            ' For these four issuers only the Bis copies get IVI replaced by M, and the primary
            ' fields stay as read. For every other non-ESP issuer both are replaced. Each guard
            ' tests the primary field, even when it decides only the Bis copy.
            If Not _DNI.CodigoPaisEmisor = "RUS" AndAlso Not _DNI.CodigoPaisEmisor = "LTU" AndAlso Not _DNI.CodigoPaisEmisor = "UKR" AndAlso Not _DNI.CodigoPaisEmisor = "FIN" Then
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

        ' The type letters are corrected before the prefix test, so a misread type still counts.
        ' Any type starting with V marks the document as a visa here and also changes the ESP
        ' handling below.
        _DNI.LetrasTipoDocumentoMRZ = CorregirLetrasTipoDocumentoPasaporte(_DNI.LetrasTipoDocumentoMRZ)

        If _DNI.LetrasTipoDocumentoMRZ.StartsWith("V") Then
            _DNI.Observaciones = "VISADO"
        End If

        ' Support-number confidence starts at 0, and only the ESP branch can raise it. The block
        ' after the Select clears it again for every other issuer.
        _DNI.NumeroSoporteConfianza = 0 ' Siempre que no sea español 

        ' Set to True for all issuers; only the ESP case turns it back to False.
        _DNI.ProvinciaNacimientoEsUnPais = True

        Select Case _DNI.CodigoPaisEmisor

            Case "FRA"
                ' A number longer than 5 characters is rebuilt from the raw OCR-B value in three
                ' slices. Positions 0-1 go through ArreglarPosibleNumero, 2-3 through
                ' ArreglarPosibleLetras, and 4 onward through ArreglarPosibleNumero. For example,
                ' a 9-character value splits 2+2+5.
                If _DNI.NumeroDocumento.Length > 5 Then
                    _DNI.NumeroDocumento = ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumerDocumentoOCRB.Substring(0, 2)) & ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumerDocumentoOCRB.Substring(2, 2)) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumerDocumentoOCRB.Substring(4, _DNI.NumerDocumentoOCRB.Length - 4))
                Else
                    _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                End If

            Case "ESP"

                ' The slicing depends on visa status and length. A visa keeps positions 1-2
                ' unchanged, between a one-character letter slice and a numeric tail. Otherwise, 9
                ' characters split 3+6, 7 characters split 1+6, and any other length over 4 (for
                ' example 8) splits 2+6 as letters then numbers. Numbers of 4 characters or fewer
                ' stay as read.
                If _DNI.NumeroDocumento.Length > 4 Then
                    If _DNI.LetrasTipoDocumentoMRZ.StartsWith("V") Then
                        _DNI.NumeroDocumento = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumeroDocumento.Substring(0, 1)) & _DNI.NumeroDocumento.Substring(1, 2) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(3, _DNI.NumeroDocumento.Length - 3))
                    ElseIf _DNI.NumeroDocumento.Length = 9 Then
                        _DNI.NumeroDocumento = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumeroDocumento.Substring(0, 3)) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(3, _DNI.NumeroDocumento.Length - 3))
                    ElseIf _DNI.NumeroDocumento.Length = 7 Then
                        _DNI.NumeroDocumento = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumeroDocumento.Substring(0, 1)) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(1, _DNI.NumeroDocumento.Length - 1))
                    Else
                        _DNI.NumeroDocumento = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumeroDocumento.Substring(0, 2)) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(2, _DNI.NumeroDocumento.Length - 2))
                    End If
                End If

                _DNI.ProvinciaNacimientoEsUnPais = False

                ' A visa carries no support number, so it is blanked at confidence 0 rather than
                ' corrected.
                If Not _DNI.LetrasTipoDocumentoMRZ.StartsWith("V") Then
                    CorregiryCalcularIndiceConfianzaNumeroSoporte()
                Else
                    _DNI.NumeroSoporte = String.Empty
                    _DNI.NumeroSoporteConfianza = 0
                End If


            Case "NLD"

                ' A 9-character number is re-sliced only when a check digit was read and the
                ' current value fails it. The candidate is written into NumerDocumentoOCRB even if
                ' it also fails. NumeroDocumento takes it only when its computed digit matches.
                If _DNI.NumeroDocumento.Length = 9 Then
                    If Not String.IsNullOrEmpty(_DNI.DigitoControl1NumDocOCRB) Then
                        If CalcularDigitoControlMRZ_Pasaportes(_DNI.NumeroDocumento) <> _DNI.DigitoControl1NumDocOCRB Then
                            ' Slices: positions 0-1 as letters, 2-3 as numbers, 4 as a letter, 5-8
                            ' as numbers.
                            _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumeroDocumento.Substring(0, 2)) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(2, 2)) & ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumeroDocumento.Substring(4, 1)) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(5, _DNI.NumeroDocumento.Length - 5))

                            If CalcularDigitoControlMRZ_Pasaportes(_DNI.NumerDocumentoOCRB) = _DNI.DigitoControl1NumDocOCRB Then

                                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB

                            End If
                        End If
                    End If
                End If

            Case "KOR"

                ' Only numbers whose first two characters are letters are tried. Those two
                ' characters are kept, and the rest passes through ArreglarPosibleNumero. The
                ' result is adopted only if its computed digit matches.
                If EsCadenaSoloLetras(_DNI.NumeroDocumento.Substring(0, 2)) Then

                    If CalcularDigitoControlMRZ_Pasaportes(_DNI.NumeroDocumento) <> _DNI.DigitoControl1NumDocOCRB Then
                        _DNI.NumerDocumentoOCRB = _DNI.NumeroDocumento.Substring(0, 2) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(2, _DNI.NumeroDocumento.Length - 2))
                        If CalcularDigitoControlMRZ_Pasaportes(_DNI.NumerDocumentoOCRB) = _DNI.DigitoControl1NumDocOCRB Then

                            _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB

                        End If
                    End If
                End If

            Case "POL"

                ' For numbers over 3 characters, the first two go through ArreglarPosibleLetras
                ' and the rest through ArreglarPosibleNumero; for example, 9 characters split 2+7.
                If _DNI.NumeroDocumento.Length > 3 Then

                    _DNI.NumeroDocumento = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumeroDocumento.Substring(0, 2)) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(2, _DNI.NumeroDocumento.Length - 2))
                End If

            Case "NGA", "ECU", "ITA"

                ' Same as the POL case, but with a single leading letter slice, so 9 characters
                ' split 1+8.
                If _DNI.NumeroDocumento.Length > 3 Then

                    _DNI.NumeroDocumento = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumeroDocumento.Substring(0, 1)) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(1, _DNI.NumeroDocumento.Length - 1))
                End If

            Case "SWE", "GBR", "PER", "PRY", "ROU", "DNK", "NOR"

                ' The whole number goes through ArreglarPosibleNumero, with no length test and no
                ' check-digit guard.
                _DNI.NumeroDocumento = ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento)

            Case "CPV", "SLV"

                ' Re-sliced as one letter plus a numeric tail, but only when a check digit was
                ' read and fails. As in the NLD case, the candidate overwrites NumerDocumentoOCRB
                ' but is adopted only if its digit matches.
                If _DNI.NumeroDocumento.Length > 2 Then
                    If Not String.IsNullOrEmpty(_DNI.DigitoControl1NumDocOCRB) Then
                        If CalcularDigitoControlMRZ_Pasaportes(_DNI.NumeroDocumento) <> _DNI.DigitoControl1NumDocOCRB Then
                            _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumeroDocumento.Substring(0, 1)) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(1, _DNI.NumeroDocumento.Length - 1))
                            If CalcularDigitoControlMRZ_Pasaportes(_DNI.NumerDocumentoOCRB) = _DNI.DigitoControl1NumDocOCRB Then
                                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                            End If
                        End If
                    End If

                End If

            Case "USA"


                ' For 9 or more characters with a failing check digit, the whole value is passed
                ' through ArreglarPosibleNumero. The result is adopted only if its digit matches.
                If _DNI.NumeroDocumento.Length >= 9 Then
                    If Not String.IsNullOrEmpty(_DNI.DigitoControl1NumDocOCRB) Then
                        If CalcularDigitoControlMRZ_Pasaportes(_DNI.NumeroDocumento) <> _DNI.DigitoControl1NumDocOCRB Then
                            _DNI.NumerDocumentoOCRB = ArreglarPosibleNumero(_DNI.NumeroDocumento)

                            If CalcularDigitoControlMRZ_Pasaportes(_DNI.NumerDocumentoOCRB) = _DNI.DigitoControl1NumDocOCRB Then
                                _DNI.NumeroDocumento = _DNI.NumerDocumentoOCRB
                            End If
                        End If
                    End If
                End If

            Case "IRL"

                ' Only 9-character numbers are reshaped: positions 0-1 through
                ' ArreglarPosibleLetras, position 2 kept as read, and 3-8 through
                ' ArreglarPosibleNumero.
                If _DNI.NumeroDocumento.Length = 9 Then

                    _DNI.NumeroDocumento = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumeroDocumento.Substring(0, 2)) & _DNI.NumeroDocumento.Substring(2, 1) & ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumeroDocumento.Substring(3, _DNI.NumeroDocumento.Length - 3))

                End If

        End Select

        ' Confidence ladder for the final number. An empty number scores 0, and a missing check
        ' digit scores 25. A computed digit that matches scores 100. A match after every O becomes
        ' D scores 95, and the D spelling is kept. Anything else scores 50.
        If String.IsNullOrEmpty(_DNI.NumeroDocumento) Then
            _DNI.NumeroDocumentoConfianza = 0
        ElseIf String.IsNullOrEmpty(_DNI.DigitoControl1NumDocOCRB) Then
            _DNI.NumeroDocumentoConfianza = 25
        ElseIf CalcularDigitoControlMRZ_Pasaportes(_DNI.NumeroDocumento) = _DNI.DigitoControl1NumDocOCRB Then
            _DNI.NumeroDocumentoConfianza = 100
        ElseIf CalcularDigitoControlMRZ_Pasaportes(_DNI.NumeroDocumento.Replace("O", "D")) = _DNI.DigitoControl1NumDocOCRB Then
            _DNI.NumeroDocumento = _DNI.NumeroDocumento.Replace("O", "D")
            _DNI.NumeroDocumentoConfianza = 95
        Else
            _DNI.NumeroDocumentoConfianza = 50
        End If


        ' Non-ESP name fields are set to 90 and the support number is cleared. For ESP, only in
        ' the BRANOLIO client assembly are names at 25 raised to 55 when they are letters only.
        If Not _DNI.CodigoPaisEmisor = "ESP" Then
            _DNI.NombreApellidoPrimeroConfianza = "90"
            _DNI.NombreApellidoSegundoConfianza = "90"
            _DNI.NombrePropioConfianza = "90"
            _DNI.NumeroSoporte = String.Empty
            _DNI.NumeroSoporteConfianza = 0
        ElseIf My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente" Then
            If _DNI.NombrePropioConfianza = "25" AndAlso EsCadenaCorrectaSoloLetras(_DNI.NombrePropio) Then
                _DNI.NombrePropioConfianza = "55"
            End If
            If _DNI.NombreApellidoPrimeroConfianza = "25" AndAlso EsCadenaCorrectaSoloLetras(_DNI.NombreApellidoPrimero) Then
                _DNI.NombreApellidoPrimeroConfianza = "55"
            End If
            If _DNI.NombreApellidoSegundoConfianza = "25" AndAlso EsCadenaCorrectaSoloLetras(_DNI.NombreApellidoSegundo) Then
                _DNI.NombreApellidoSegundoConfianza = "55"
            End If
        End If

        ' Dates come straight from the OCR-B readings. The scoring must run after
        ' LimpiarFechasNoValidas, because any date that call leaves empty scores 0.
        _DNI.FechaCaducidad = _DNI.FechaCaducidadOCRB
        _DNI.FechaNacimiento = _DNI.FechaNacimientoOCRB

        LimpiarFechasNoValidas(_DNI)
        DecidirIndiceConfianzaFechas()

        Return _Resultado

    End Function


    ''' <summary>
    ''' Each date scores 0 when empty, and 100 when CalcularDigitoControlMRZ_Pasaportes on it equals
    ''' the read check digit. It scores 55 both when the check digit is missing and when it differs.
    ''' So a missing digit and a wrong digit score the same, unlike the document number's 25/50
    ''' split.
    ''' </summary>
    Private Sub DecidirIndiceConfianzaFechas()
        If String.IsNullOrEmpty(_DNI.FechaNacimiento) Then
            _DNI.FechaNacimientoConfianza = 0
        ElseIf String.IsNullOrEmpty(_DNI.digitoControl2FecNacOCRB) Then
            _DNI.FechaNacimientoConfianza = 55
        ElseIf CalcularDigitoControlMRZ_Pasaportes(_DNI.FechaNacimiento) = _DNI.digitoControl2FecNacOCRB Then
            _DNI.FechaNacimientoConfianza = 100
        Else
            _DNI.FechaNacimientoConfianza = 55
        End If

        If String.IsNullOrEmpty(_DNI.FechaCaducidad) Then
            _DNI.FechaCaducidadConfianza = 0
        Else
            If String.IsNullOrEmpty(_DNI.digitoControl3FecCadOCRB) Then
                _DNI.FechaCaducidadConfianza = 55
            Else
                If CalcularDigitoControlMRZ_Pasaportes(_DNI.FechaCaducidad) = _DNI.digitoControl3FecCadOCRB Then
                    _DNI.FechaCaducidadConfianza = 100
                Else
                    _DNI.FechaCaducidadConfianza = 55
                End If
            End If
        End If


    End Sub


    ''' <summary>
    ''' Resolves nationality from CodigoPaisOCRB in order. An empty code clears the code and the
    ''' name. Fixed readings are mapped directly: SNE or SHE to SWE at 90, and the filler-padded
    ''' D&lt;&lt; and SI&lt; to DEU and SVN at 100. Next comes a known trigram with a known name at
    ''' 100, then correction. Reaching the end means no step succeeded, and confidence is set to 0.
    ''' </summary>
    Private Sub DedicirCodigoPaisNacionalidad()

        Dim _Pais As String = ""
        _DNI.CodigoPaisConfianza = 0
        Dim codigoTrigrama As String = ""
        If String.IsNullOrEmpty(_DNI.CodigoPaisOCRB) Then
            _DNI.CodigoPais = ""
            _DNI.CodigoPaisConfianza = 0
            _DNI.Nacion = ""
            Exit Sub
        End If
        ' SNE and SHE score 90 here but 100 in the issuer version.
        If _DNI.CodigoPaisOCRB = "SNE" OrElse _DNI.CodigoPaisOCRB = "SHE" Then
            _DNI.CodigoPais = "SWE"
            _DNI.Nacion = "SUECIA"
            _DNI.CodigoPaisConfianza = 90
            Exit Sub
        ElseIf _DNI.CodigoPaisOCRB = "D<<" Then
            _DNI.CodigoPais = "DEU"
            _DNI.Nacion = "ALEMANIA"
            _DNI.CodigoPaisConfianza = 100
            Exit Sub
        ElseIf _DNI.CodigoPaisOCRB = "SI<" Then
            _DNI.CodigoPais = "SVN"
            _DNI.Nacion = "ESLOVENIA"
            _DNI.CodigoPaisConfianza = 100
            Exit Sub
        End If

        ' A known trigram whose name lookup comes back empty leaves CodigoPais set and falls
        ' through to the correction steps. If those also fail, the last line drops confidence to 0
        ' while the code stays assigned.
        If Diccionarios.Trigramas.ExisteClave(_DNI.CodigoPaisOCRB) Then
            _DNI.CodigoPais = _DNI.CodigoPaisOCRB
            _DNI.CodigoPaisConfianza = 100
            _Pais = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
            If Not String.IsNullOrEmpty(_Pais) Then
                _DNI.CodigoPaisConfianza = 100
                _DNI.Nacion = _Pais
                Exit Sub
            End If
        End If

        'INTENTAR CORREGIR
        If Not IsNumeric(_DNI.CodigoPaisOCRB) Then

            ' Any non-numeric code starting with ES is taken as Spain at 90. A one-character code
            ' makes Substring throw; the error leaves this Sub, and TomaDecisiones resumes with
            ' its next call.
            If _DNI.CodigoPaisOCRB.Substring(0, 2) = "ES" Then
                _DNI.CodigoPais = "ESP"
                _DNI.CodigoPaisConfianza = 90
                _DNI.Nacion = "ESPAÑA"
                Exit Sub
            End If

            ' A correction from the trigram dictionary is scored 100, and its name is stored even
            ' when the name lookup returns empty.
            codigoTrigrama = Diccionarios.Trigramas.ObtenerCorreccion(_DNI.CodigoPaisOCRB)

            If Not String.IsNullOrEmpty(codigoTrigrama) Then
                _DNI.CodigoPais = codigoTrigrama
                _DNI.CodigoPaisConfianza = 100
                _Pais = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                _DNI.Nacion = _Pais
                Exit Sub

            End If

        End If

        _DNI.CodigoPaisConfianza = 0

    End Sub

    ''' <summary>
    ''' Same decision chain as DedicirCodigoPaisNacionalidad, reading CodigoPaisCaraA into
    ''' CodigoPaisEmisor and NacionEmisora. The only difference in scores is that SHE and SNE get
    ''' 100 here.
    ''' </summary>
    Private Sub DedicirCodigoPaisEmisor()

        Dim _Pais As String = ""
        _DNI.CodigoPaisEmisorConfianza = 0
        Dim codigoTrigrama As String = ""
        If String.IsNullOrEmpty(_DNI.CodigoPaisCaraA) Then
            _DNI.CodigoPaisEmisor = ""
            _DNI.CodigoPaisEmisorConfianza = 0
            _DNI.NacionEmisora = ""
            Exit Sub
        End If
        If _DNI.CodigoPaisCaraA = "SHE" OrElse _DNI.CodigoPaisCaraA = "SNE" Then
            _DNI.CodigoPaisEmisor = "SWE"
            _DNI.NacionEmisora = "SUECIA"
            _DNI.CodigoPaisEmisorConfianza = 100
            Exit Sub
        ElseIf _DNI.CodigoPaisCaraA = "D<<" Then
            _DNI.CodigoPaisEmisor = "DEU"
            _DNI.NacionEmisora = "ALEMANIA"
            _DNI.CodigoPaisEmisorConfianza = 100
            Exit Sub
        ElseIf _DNI.CodigoPaisCaraA = "SI<" Then
            _DNI.CodigoPaisEmisor = "SVN"
            _DNI.NacionEmisora = "ESLOVENIA"
            _DNI.CodigoPaisEmisorConfianza = 100
            Exit Sub
        End If

        If Diccionarios.Trigramas.ExisteClave(_DNI.CodigoPaisCaraA) Then
            _DNI.CodigoPaisEmisor = _DNI.CodigoPaisCaraA
            _DNI.CodigoPaisEmisorConfianza = 100
            _Pais = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPaisEmisor)
            If Not String.IsNullOrEmpty(_Pais) Then
                _DNI.CodigoPaisEmisorConfianza = 100
                _DNI.NacionEmisora = _Pais
                Exit Sub
            End If
        End If

        'INTENTAR CORREGIR
        If Not IsNumeric(_DNI.CodigoPaisCaraA) Then

            If _DNI.CodigoPaisCaraA.Substring(0, 2) = "ES" Then
                _DNI.CodigoPaisEmisor = "ESP"
                _DNI.CodigoPaisEmisorConfianza = 90
                _DNI.NacionEmisora = "ESPAÑA"
                Exit Sub
            End If

            codigoTrigrama = Diccionarios.Trigramas.ObtenerCorreccion(_DNI.CodigoPaisCaraA)

            If Not String.IsNullOrEmpty(codigoTrigrama) Then
                _DNI.CodigoPaisEmisor = codigoTrigrama
                _DNI.CodigoPaisEmisorConfianza = 100
                _Pais = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPaisEmisor)
                _DNI.NacionEmisora = _Pais
                Exit Sub

            End If

        End If

        _DNI.CodigoPaisEmisorConfianza = 0

    End Sub

    ''' <summary>
    ''' Fills or overrides one country with the other at confidence 50. When both are set and
    ''' differ, only a side at 0 is replaced, and only if the other side is above 0. Two positive
    ''' scores, or two zero scores, leave both unchanged. Example: nationality empty and issuer FRA
    ''' at 100 gives nationality FRA, with its name copied, at 50. When both are empty, nothing
    ''' changes.
    ''' </summary>
    Private Sub DedicirCodigoPaisEmisorNacionalidad()

        If Not String.IsNullOrEmpty(_DNI.CodigoPais) AndAlso Not String.IsNullOrEmpty(_DNI.CodigoPaisEmisor) Then
            If _DNI.CodigoPais <> _DNI.CodigoPaisEmisor Then
                If _DNI.CodigoPaisConfianza = 0 AndAlso _DNI.CodigoPaisEmisorConfianza > 0 Then
                    _DNI.CodigoPais = _DNI.CodigoPaisEmisor
                    _DNI.CodigoPaisConfianza = 50
                    _DNI.Nacion = _DNI.NacionEmisora
                ElseIf _DNI.CodigoPaisConfianza > 0 AndAlso _DNI.CodigoPaisEmisorConfianza = 0 Then
                    _DNI.CodigoPaisEmisor = _DNI.CodigoPais
                    _DNI.CodigoPaisEmisorConfianza = 50
                    _DNI.NacionEmisora = _DNI.Nacion
                End If
            End If
        ElseIf Not String.IsNullOrEmpty(_DNI.CodigoPaisEmisor) AndAlso String.IsNullOrEmpty(_DNI.CodigoPais) Then
            _DNI.CodigoPais = _DNI.CodigoPaisEmisor
            _DNI.CodigoPaisConfianza = 50
            _DNI.Nacion = _DNI.NacionEmisora
        ElseIf String.IsNullOrEmpty(_DNI.CodigoPaisEmisor) AndAlso Not String.IsNullOrEmpty(_DNI.CodigoPais) Then
            _DNI.CodigoPaisEmisor = _DNI.CodigoPais
            _DNI.CodigoPaisEmisorConfianza = 50
            _DNI.NacionEmisora = _DNI.Nacion
        End If

    End Sub

    ''' <summary>
    ''' Spanish support numbers come in two shapes, chosen by whether the value contains '&lt;'.
    ''' With fillers, they are stripped and the value is checked by
    ''' EsCadenaNumeroSoportePorFormatoPasaporteA. Without fillers, it is checked by
    ''' EsCadenaNumeroSoportePorFormatoPasaporteRE. A failed check is repaired by length and prefix,
    ''' and confidence falls as more of the value has to be rewritten.
    ''' </summary>
    Private Sub CorregiryCalcularIndiceConfianzaNumeroSoporte()
        Dim NumSoporte As String = String.Empty

        If _DNI.NumeroSoporte.Contains("<") Then
            NumSoporte = _DNI.NumeroSoporte.Replace("<", "")
            If EsCadenaNumeroSoportePorFormatoPasaporteA(NumSoporte) Then
                _DNI.NumeroSoporte = NumSoporte
                _DNI.NumeroSoporteConfianza = 100
            Else
                ' A length other than 11 keeps the stripped value at 0. For 11 characters, A plus
                ' eight digits with a tail other than 00 has the tail forced, e.g. A12345678XY
                ' becomes A1234567800 at 90. A value starting with A and ending in 00 has
                ' positions 1-8 passed through ArreglarPosibleNumero, at 75. Anything else has its
                ' first character replaced by A, positions 1-8 repaired and 00 forced, at 50.
                If NumSoporte.Length <> 11 Then
                    _DNI.NumeroSoporte = NumSoporte
                    _DNI.NumeroSoporteConfianza = 0
                ElseIf NumSoporte.StartsWith("A") AndAlso Not NumSoporte.EndsWith("00") AndAlso EsCadenaSoloNumeros(NumSoporte.Substring(1, NumSoporte.Length - 3)) Then
                    _DNI.NumeroSoporte = NumSoporte.Substring(0, 9) + "00"
                    _DNI.NumeroSoporteConfianza = 90
                ElseIf NumSoporte.StartsWith("A") AndAlso NumSoporte.EndsWith("00") Then
                    _DNI.NumeroSoporte = "A" & ArreglarPosibleNumero(NumSoporte.Substring(1, NumSoporte.Length - 3)) & "00"
                    _DNI.NumeroSoporteConfianza = 75
                Else
                    _DNI.NumeroSoporte = "A" & ArreglarPosibleNumero(NumSoporte.Substring(1, NumSoporte.Length - 3)) & "00"
                    _DNI.NumeroSoporteConfianza = 50
                End If
            End If
        Else
            NumSoporte = _DNI.NumeroSoporte
            If EsCadenaNumeroSoportePorFormatoPasaporteRE(NumSoporte) Then
                _DNI.NumeroSoporte = NumSoporte
                _DNI.NumeroSoporteConfianza = 100
            Else
                ' A length other than 14 keeps the value at 0. For 14 characters with an RE
                ' prefix, positions 2-13 are repaired at 75. Without the prefix, if positions 2-13
                ' are already digits, only the first two characters are replaced by RE at 90 (e.g.
                ' 8E123456789012 becomes RE123456789012). Failing both, the result is RE plus the
                ' repaired positions 2-13, at 50.
                If NumSoporte.Length <> 14 Then
                    _DNI.NumeroSoporte = NumSoporte
                    _DNI.NumeroSoporteConfianza = 0
                ElseIf NumSoporte.StartsWith("RE") Then
                    _DNI.NumeroSoporte = "RE" & ArreglarPosibleNumero(NumSoporte.Substring(2, 12))
                    _DNI.NumeroSoporteConfianza = 75

                ElseIf EsCadenaSoloNumeros(NumSoporte.Substring(2, 12)) Then
                    _DNI.NumeroSoporte = "RE" & NumSoporte.Substring(2, 12)
                    _DNI.NumeroSoporteConfianza = 90
                Else
                    _DNI.NumeroSoporte = "RE" & ArreglarPosibleNumero(NumSoporte.Substring(2, 12))
                    _DNI.NumeroSoporteConfianza = 50
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Merges a second reading into the first, field by field. For each field group, the second
    ''' reading's value and confidence are copied only when its confidence is strictly higher, so
    ''' ties keep the first. _DNIDefinitivo is assigned the same object as _DNI, so the merge writes
    ''' into the first reading itself and returns that reading; the instance created by New is not
    ''' used.
    ''' </summary>
    Public Function DecidirMejoresCamposPasaporte(ByVal _DNISegundo As ntnDocumentoIdentidad) As ntnDocumentoIdentidad
        Dim _DNIDefinitivo As New ntnDocumentoIdentidad

        _DNIDefinitivo = _DNI

        'Recorremos los campos y nos quedamos por los de mayor confianza
        If _DNI.NumeroDocumentoConfianza < _DNISegundo.NumeroDocumentoConfianza Then
            _DNIDefinitivo.NumeroDocumentoConfianza = _DNISegundo.NumeroDocumentoConfianza
            _DNIDefinitivo.NumeroDocumento = _DNISegundo.NumeroDocumento
        End If
        If _DNI.NumeroSoporteConfianza < _DNISegundo.NumeroSoporteConfianza Then
            _DNIDefinitivo.NumeroSoporteConfianza = _DNISegundo.NumeroSoporteConfianza
            _DNIDefinitivo.NumeroSoporte = _DNISegundo.NumeroSoporte
        End If
        If _DNI.NombreApellidoPrimeroConfianza < _DNISegundo.NombreApellidoPrimeroConfianza Then
            _DNIDefinitivo.NombreApellidoPrimeroConfianza = _DNISegundo.NombreApellidoPrimeroConfianza
            _DNIDefinitivo.NombreApellidoPrimero = _DNISegundo.NombreApellidoPrimero
            ' The Bis copy is overwritten with the chosen name, so the first reading's alternate
            ' spelling is not kept for that field.
            _DNIDefinitivo.NombreApellidoPrimeroBis = _DNIDefinitivo.NombreApellidoPrimero
        End If
        If _DNI.NombreApellidoSegundoConfianza < _DNISegundo.NombreApellidoSegundoConfianza Then
            _DNIDefinitivo.NombreApellidoSegundoConfianza = _DNISegundo.NombreApellidoSegundoConfianza
            _DNIDefinitivo.NombreApellidoSegundo = _DNISegundo.NombreApellidoSegundo
            _DNIDefinitivo.NombreApellidoSegundoBis = _DNIDefinitivo.NombreApellidoSegundo
        End If
        If _DNI.NombrePropioConfianza < _DNISegundo.NombrePropioConfianza Then
            _DNIDefinitivo.NombrePropioConfianza = _DNISegundo.NombrePropioConfianza
            _DNIDefinitivo.NombrePropio = _DNISegundo.NombrePropio
            _DNIDefinitivo.NombrePropioBis = _DNIDefinitivo.NombrePropio
        End If

        If _DNI.FechaNacimientoConfianza < _DNISegundo.FechaNacimientoConfianza Then
            _DNIDefinitivo.FechaNacimientoConfianza = _DNISegundo.FechaNacimientoConfianza
            _DNIDefinitivo.FechaNacimiento = _DNISegundo.FechaNacimiento
        End If
        If _DNI.FechaCaducidadConfianza < _DNISegundo.FechaCaducidadConfianza Then
            _DNIDefinitivo.FechaCaducidadConfianza = _DNISegundo.FechaCaducidadConfianza
            _DNIDefinitivo.FechaCaducidad = _DNISegundo.FechaCaducidad
        End If
        If _DNI.SexoConfianza < _DNISegundo.SexoConfianza Then
            _DNIDefinitivo.SexoConfianza = _DNISegundo.SexoConfianza
            _DNIDefinitivo.Sexo = _DNISegundo.Sexo
        End If

        ' Codes, confidences and country names are taken together from the second reading.
        If _DNI.CodigoPaisConfianza < _DNISegundo.CodigoPaisConfianza Then
            _DNIDefinitivo.CodigoPaisConfianza = _DNISegundo.CodigoPaisConfianza
            _DNIDefinitivo.CodigoPais = _DNISegundo.CodigoPais
            _DNIDefinitivo.Nacion = _DNISegundo.Nacion
        End If
        If _DNI.CodigoPaisEmisorConfianza < _DNISegundo.CodigoPaisEmisorConfianza Then
            _DNIDefinitivo.CodigoPaisEmisorConfianza = _DNISegundo.CodigoPaisEmisorConfianza
            _DNIDefinitivo.CodigoPaisEmisor = _DNISegundo.CodigoPaisEmisor
            _DNIDefinitivo.NacionEmisora = _DNISegundo.NacionEmisora
        End If

        Return _DNIDefinitivo
    End Function

End Class
