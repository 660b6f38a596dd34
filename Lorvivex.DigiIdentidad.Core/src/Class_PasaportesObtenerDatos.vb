''' <summary>
''' Parses the machine-readable zone of a passport from OCR text lines and writes the document type,
''' country codes, names, document number, dates, sex, check digits and support number into the
''' ntnDocumentoIdentidad given to the constructor. ObtenerDatos_PasaporteCompleto picks which lines
''' are the first and second MRZ lines. It hands the second line to
''' AsignarSegundaLineaICaO_Pasaporte and the first line to AsignarPrimeraLineaIcaoPasaporte, which
''' passes the name part on to AsignarTerceraLineaICaODniB. The helpers share no state except the
''' _DNI object, and one branch of the second-line parser reads a country code left there by an
''' earlier call.
''' </summary>
Class Class_PasaportesObtenerDatos

    ''' <summary>
    ''' Target of every parse; each helper overwrites its fields, so later calls replace values
    ''' written by earlier ones.
    ''' </summary>
    Private Property _DNI As ntnDocumentoIdentidad

    ''' <summary>
    ''' CType throws InvalidCastException when the argument cannot be converted, so a wrong object
    ''' fails here rather than during parsing.
    ''' </summary>
    Sub New(DNI As Object)
        _DNI = CType(DNI, ntnDocumentoIdentidad)
    End Sub

#Region "Metodos string"

    ''' <summary>
    ''' Codigo stays Correcto unless an exception escapes a helper (General) or no second line was
    ''' accepted (ErrorProcesar, which overrides General). The count in Errores never reaches the
    ''' result.
    ''' </summary>
    Public Function ObtenerDatos_PasaporteCompleto(arrOCRLimp() As String) As Resultado
        Dim Resulto As New Resultado
        Dim UnItemIcao As String = ""
        Resulto.Codigo = EResultado.Correcto
        Dim Errores As Integer = 0
        Dim I As Integer = 0
        Dim bEstaleidoPimerRenglon As Boolean = False
        Dim IniciarEnIdex As Integer = 0
        Dim ColIcao As New Collection
        Dim IndexSegundaLineaIcao As Integer = 0
        Try
            ' Fast path for exactly two lines, each with a "<" after its first character. A
            ' failure on either line resets the index, so the result becomes ErrorProcesar.
            If arrOCRLimp.GetUpperBound(0) = 1 AndAlso arrOCRLimp(0).IndexOf("<") > 0 AndAlso arrOCRLimp(1).IndexOf("<") > 0 Then
                IndexSegundaLineaIcao = 1
                If Not AsignarPrimeraLineaIcaoPasaporte(arrOCRLimp(0)) Then
                    Errores += 1
                    IndexSegundaLineaIcao = 0
                End If
                If Not AsignarSegundaLineaICaO_Pasaporte(arrOCRLimp(1)) Then
                    Errores += 1
                    IndexSegundaLineaIcao = 0
                End If
            Else
                ' Scans from the last line upward, because the second MRZ line is normally the
                ' bottom line of the OCR output.
                I = arrOCRLimp.GetUpperBound(0)
                While I >= 0
                    UnItemIcao = Trim(arrOCRLimp(I))
                    ' A candidate is either a line with "<" and 4 to 49 non-filler characters
                    ' (only while nothing was found yet), or a 44-character line with no "<" after
                    ' its first character. The parse call runs as part of the test, so _DNI is
                    ' written even for candidates that end up rejected.
                    If ((IndexSegundaLineaIcao = 0 AndAlso UnItemIcao.IndexOf("<") >= 0 AndAlso UnItemIcao.Replace("<", "").Length > 3 AndAlso UnItemIcao.Replace("<", "").Length < 50) OrElse (UnItemIcao.IndexOf("<") <= 0 AndAlso UnItemIcao.Length = 44)) AndAlso AsignarSegundaLineaICaO_Pasaporte(UnItemIcao) Then
                        IndexSegundaLineaIcao = 1
                        bEstaleidoPimerRenglon = True

                        If I - 1 >= 0 AndAlso arrOCRLimp(I - 1).IndexOf("<") >= 0 Then
                            If I - 2 >= 0 Then
                                If arrOCRLimp(I - 2).IndexOf("<") >= 0 AndAlso (arrOCRLimp(I - 2) & arrOCRLimp(I - 1)).Length <= 31 Then
                                    AsignarPrimeraLineaIcaoPasaporte(arrOCRLimp(I - 2) & arrOCRLimp(I - 1))
                                    I -= 2
                                    IndexSegundaLineaIcao = 2
                                Else
                                    AsignarPrimeraLineaIcaoPasaporte(arrOCRLimp(I - 1))
                                    I -= 1
                                    IndexSegundaLineaIcao = 2
                                End If
                            Else
                                AsignarPrimeraLineaIcaoPasaporte(arrOCRLimp(I - 1))
                                I -= 1
                                IndexSegundaLineaIcao = 2
                            End If
                        End If
                    End If
                    If Not bEstaleidoPimerRenglon Then
                        bEstaleidoPimerRenglon = True
                    End If ' deprecado
                    bEstaleidoPimerRenglon = False
                    I -= 1
                End While
            End If
        Catch ex As Exception
            ' Substring calls in the helpers throw on lines shorter than their fixed offsets; such
            ' an exception ends the whole scan here.
            Resulto.Codigo = EResultado.General
            Resulto.Texto = ex.Message
        End Try

        If IndexSegundaLineaIcao = 0 Then
            Resulto.Codigo = EResultado.ErrorProcesar
        End If

        Return Resulto
    End Function

    ''' <summary>
    ''' Returns False for null or for fewer than 7 characters, which the fixed offsets below need.
    ''' Otherwise the result comes from the name parser.
    ''' </summary>
    Private Function AsignarPrimeraLineaIcaoPasaporte(strcad As String) As Boolean
        Dim lRes As Boolean = False
        Dim NumeroSoporteOCRL As String = ""
        Dim paisOCRL As String = ""
        If String.IsNullOrEmpty(strcad) OrElse strcad.Length < 7 Then
            Return lRes
        End If

        ' A leading "<" means the type letter was lost, so the type is forced to "P", the country
        ' is read from characters 1 to 3 and the names start at 4.
        If strcad.StartsWith("<") Then
            paisOCRL = strcad.Substring(1, 3)
            NumeroSoporteOCRL = strcad.Substring(4, strcad.Length - 4)
            _DNI.LetrasTipoDocumentoMRZ = "P"
        Else
            ' Longer lines are cut to 44 characters. A line not starting with P or V is assumed to
            ' have one stray leading character, which is dropped.
            strcad = strcad.Replace(" ", "")
            If strcad.Length > 44 Then
                If strcad.StartsWith("P") OrElse strcad.StartsWith("V") Then
                    strcad = strcad.Substring(0, 44)
                Else
                    strcad = strcad.Substring(1, 44)
                End If
            End If
            _DNI.LetrasTipoDocumentoMRZ = strcad.Substring(0, 2)

            ' With indPais at or below 3, the country follows the first "<". For example,
            ' "P<ESPGARCIA<<JUAN" gives indPais 1, country "ESP" and names "GARCIA<<JUAN".
            Dim indPais As Integer = strcad.IndexOf("<")
            If indPais <= 3 Then
                Dim bFormatoD As Boolean = False
                ' For prefixes PCO, PCD and PND followed by "<<", the country is the single letter
                ' "D" and the names start at 5.
                If indPais = 3 AndAlso strcad(4) = "<" Then
                    If strcad.Substring(0, 3) = "PCO" OrElse strcad.Substring(0, 3) = "PCD" OrElse strcad.Substring(0, 3) = "PND" Then
                        paisOCRL = "D"
                        NumeroSoporteOCRL = strcad.Substring(5, strcad.Length - 5)
                        bFormatoD = True
                    End If
                End If
                If Not bFormatoD Then
                    paisOCRL = strcad.Substring(indPais + 1, 3)
                    NumeroSoporteOCRL = strcad.Substring(indPais + 4, strcad.Length - indPais - 4)
                End If
            Else
                ' With no early "<", the type usually reads "PI" and characters 1 to 3 read "ISP".
                ' That combination is mapped to type "P", country "ESP", names from 4. Any other
                ' line takes the country from characters 2 to 4.
                If strcad.Substring(1, 3) = "ISP" AndAlso _DNI.LetrasTipoDocumentoMRZ = "PI" Then
                    _DNI.LetrasTipoDocumentoMRZ = "P"
                    paisOCRL = "ESP"
                    NumeroSoporteOCRL = strcad.Substring(4, strcad.Length - 4)
                Else
                    paisOCRL = strcad.Substring(2, 3)
                    NumeroSoporteOCRL = strcad.Substring(5, strcad.Length - 5)
                End If
            End If
        End If
        ' "1SP" is mapped to ESP, the same kind of correction as "5SP" in the second-line parser.
        If paisOCRL = "1SP" Then
            paisOCRL = "ESP"
        End If

        _DNI.CodigoPaisCaraA = ArreglarPosibleLetras(paisOCRL)

        lRes = AsignarTerceraLineaICaODniB(NumeroSoporteOCRL)
        Return lRes
    End Function

    ''' <summary>
    ''' Splits the MRZ name field into given name and first and second surname. It returns False
    ''' only when the field is empty or has no "&lt;". The three name fields are cleared before any
    ''' parsing.
    ''' </summary>
    Private Function AsignarTerceraLineaICaODniB(STRCAD As String) As Boolean
        Dim lRes As Boolean = False
        Dim NombreCodif_ICAPO As String = ""
        If String.IsNullOrEmpty(STRCAD) Then
            Return lRes
        End If

        Dim ctrBIn As Integer = STRCAD.IndexOf("<")
        If ctrBIn = -1 Then
            Return lRes
        End If

        _DNI.NombrePropioCaraOCRB = String.Empty
        _DNI.NombreApellidoPrimeroOCRB = String.Empty
        _DNI.NombreApellidoSegundoOCRB = String.Empty

        STRCAD = STRCAD.Replace(" ", "")


        ' A trailing "<" filler is taken to mean the name was not cut off.
        If STRCAD.EndsWith("<") Then
            _DNI.EstaNombreCompletoMRZ = True
        Else
            _DNI.EstaNombreCompletoMRZ = False
        End If

        ' "<<" separates surnames from given names. Past position 31, a "1<" found at 8 or later
        ' is used instead; otherwise the "<<" position is kept.
        ctrBIn = STRCAD.IndexOf("<<")
        If ctrBIn > 31 Then

            ctrBIn = STRCAD.IndexOf("1<")
            If ctrBIn < 8 Then
                ctrBIn = STRCAD.IndexOf("<<")
            End If
        End If

        If ctrBIn >= 0 Then
            ' The given name keeps everything from the separator on, with "1<" and "<" turned into
            ' spaces. For example, "GARCIA<LOPEZ<<JUAN<<" yields "JUAN".
            NombreCodif_ICAPO = STRCAD.Substring(ctrBIn, STRCAD.Length - ctrBIn)

            NombreCodif_ICAPO = NombreCodif_ICAPO.Replace("1<", " ").Trim
            NombreCodif_ICAPO = NombreCodif_ICAPO.Replace("<", " ").Trim
            _DNI.NombrePropioCaraOCRB = NombreCodif_ICAPO

            ' Surname part split on "<". For example, "GARCIA<LOPEZ" gives first GARCIA, second
            ' LOPEZ, unless EsArticulo accepts the first word, in which case both join the first
            ' surname.
            Dim CadArrString() As String = STRCAD.Substring(0, ctrBIn).Split(New [Char]() {"<"c})
            Select Case CadArrString.Length
                Case Is = 2
                    If EsArticulo(CadArrString(0)) Then
                        _DNI.NombreApellidoPrimeroOCRB = CadArrString(0) & " " & CadArrString(1)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = CadArrString(0)
                        _DNI.NombreApellidoSegundoOCRB = CadArrString(1)
                    End If
                    lRes = True
                ' With three words, an article in the middle joins the third word as the second
                ' surname. Otherwise the first two words form the first surname, and
                ' NombreApellidoPrimeroConfianza drops to 22 when neither word is an article.
                Case Is = 3
                    _DNI.NombreApellidoSegundoOCRB = CadArrString(2)
                    _DNI.NombreApellidoPrimeroOCRB = CadArrString(0)
                    If EsArticulo(CadArrString(1)) Then
                        _DNI.NombreApellidoSegundoOCRB = CadArrString(1) & " " & CadArrString(2)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = CadArrString(0) & " " & CadArrString(1)
                        If Not EsArticulo(CadArrString(0)) Then
                            _DNI.NombreApellidoPrimeroConfianza = 22
                        End If
                    End If
                    lRes = True
                Case Is < 2
                    _DNI.NombreApellidoPrimeroOCRB = CadArrString(0)
                    lRes = True
                ' With more than three words, the last is the second surname and all the others
                ' make up the first.
                Case Is > 3
                    _DNI.NombreApellidoSegundoOCRB = CadArrString(CadArrString.GetUpperBound(0))
                    _DNI.NombreApellidoPrimeroOCRB = CadArrString(0)
                    For contItem As Integer = 1 To CadArrString.GetUpperBound(0) - 1
                        _DNI.NombreApellidoPrimeroOCRB &= " " & CadArrString(contItem)
                    Next
                    lRes = True
            End Select
        Else
            ' Without "<<", the given name stays empty. The first surname takes words up to and
            ' including the first non-article after the first word, the next word starts the
            ' second surname, and the rest is appended to it.
            Dim CadArrString() As String = STRCAD.Split(New [Char]() {"<"c})
            _DNI.NombreApellidoPrimeroOCRB = CadArrString(0)

            Dim intCondi As Integer = 0

            For contItem As Integer = 1 To CadArrString.GetUpperBound(0) 'Desde index=1 para evitar la primera aparicion de "<"
                If intCondi = 0 Then
                    If EsArticulo(CadArrString(contItem)) Then
                        _DNI.NombreApellidoPrimeroOCRB &= " " & CadArrString(contItem)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB &= " " & CadArrString(contItem)
                        intCondi = 1
                    End If
                ElseIf intCondi = 1 Then
                    _DNI.NombreApellidoSegundoOCRB = CadArrString(contItem)
                    lRes = True
                    intCondi = 2
                Else
                    _DNI.NombreApellidoSegundoOCRB &= " " & CadArrString(contItem)
                End If
            Next
            lRes = True
        End If

        ' A short last word (at most three letters after the space) that EsArticulo accepts is
        ' moved from the end of the first surname to the front of the second. A preceding article
        ' is moved too, so "A B DE LA" plus "CRUZ" becomes "A B" plus "DE LA CRUZ".
        If Not String.IsNullOrEmpty(_DNI.NombreApellidoSegundoOCRB) And Not String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroOCRB) Then
            ctrBIn = _DNI.NombreApellidoPrimeroOCRB.LastIndexOf(" ")
            If ctrBIn > 0 AndAlso (_DNI.NombreApellidoPrimeroOCRB.Length - ctrBIn) <= 4 Then
                Dim CadArrString() As String = _DNI.NombreApellidoPrimeroOCRB.Split(New [Char]() {" "c})
                If EsArticulo(CadArrString(CadArrString.GetUpperBound(0))) Then
                    _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(ctrBIn, _DNI.NombreApellidoPrimeroOCRB.Length - ctrBIn).Trim & " " & _DNI.NombreApellidoSegundoOCRB
                    _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, ctrBIn).Trim
                    If CadArrString.Length >= 3 Then
                        If EsArticulo(CadArrString(CadArrString.GetUpperBound(0) - 1)) Then
                            _DNI.NombreApellidoSegundoOCRB = CadArrString(CadArrString.GetUpperBound(0) - 1) & " " & _DNI.NombreApellidoSegundoOCRB
                            _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, _DNI.NombreApellidoPrimeroOCRB.Length - CadArrString(CadArrString.GetUpperBound(0) - 1).Length)
                        End If
                    End If
                End If
            End If

        End If

        ' The clean-up runs on every path, including when no separator was found.
        _DNI.NombrePropioCaraOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombrePropioCaraOCRB)
        _DNI.NombreApellidoPrimeroOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoPrimeroOCRB)
        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Replace("/X", "A")
        _DNI.NombreApellidoSegundoOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoSegundoOCRB)


        Return lRes

    End Function

    ''' <summary>
    ''' ErroresEsperados is a position shift: every later field is read at its standard offset minus
    ''' this value. Negative values move reads right, past extra filler, and positive values move
    ''' them left, after a lost character. The method returns False only on the length test; short
    ''' input makes Substring throw instead.
    ''' </summary>
    Private Function AsignarSegundaLineaICaO_Pasaporte(STRCAD As String) As Boolean
        Dim lRes As Boolean = False

        Dim ErroresEsperados As Integer = 0

        ' An "I<" or "I " prefix is dropped so that positions line up with the passport layout.
        If STRCAD.StartsWith("I<") OrElse STRCAD.StartsWith("I ") Then
            STRCAD = STRCAD.Substring(2, STRCAD.Length - 2)
        End If
        STRCAD = STRCAD.Replace(" ", "")
        If Not (STRCAD.IndexOf("<") <> -1 AndAlso STRCAD.Length >= 30) AndAlso STRCAD.Length <> 44 Then
            Return lRes
        End If

        ' CodigoPaisOCRB here still holds the value from an earlier call on the same _DNI, so this
        ' branch needs a previous USA parse. The number then starts at 1 and everything shifts
        ' right by one.
        If STRCAD.Substring(0, 1) = "A" AndAlso _DNI.CodigoPaisOCRB = "USA" Then
            _DNI.NumerDocumentoOCRB = STRCAD.Substring(1, 9).Replace("<", "")

            _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(10, 1)
            ErroresEsperados = -1
        Else
            _DNI.NumerDocumentoOCRB = STRCAD.Substring(0, 9).Replace("<", "")

            _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(9, 1)
            ' A "<" in the check-digit slot means the number was padded. The digit is sought at
            ' 10, then 11, shifting by -1 or -2.
            If _DNI.DigitoControl1NumDocOCRB = "<" Then
                ErroresEsperados = -1
                _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(10, 1)
                If _DNI.DigitoControl1NumDocOCRB = "<" Then
                    ErroresEsperados = -2
                    _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(11, 1)
                End If
            End If
        End If
        ' At shift 0 the country comes from characters 10 to 12. At -1 it comes from 11 to 13.
        _DNI.CodigoPaisOCRB = STRCAD.Substring(10 - ErroresEsperados, 3)


        'Si el pais es DNB el formato cambia
        If _DNI.CodigoPaisOCRB <> "D<<" Then

            ' A non-numeric check digit together with a non-alphabetic country, or a "/" in the
            ' number, is read as one lost character. Number, digit and country are re-read one
            ' position to the left, and the shift becomes +1.
            If Not IsNumeric(_DNI.DigitoControl1NumDocOCRB) AndAlso Not EsCadenaSoloLetras(_DNI.CodigoPaisOCRB) Then
                ErroresEsperados = 1

                _DNI.NumerDocumentoOCRB = STRCAD.Substring(0, 8).Replace("<", "")
                _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(8, 1)
                _DNI.CodigoPaisOCRB = STRCAD.Substring(9, 3)

            ElseIf _DNI.NumerDocumentoOCRB.Contains("/") AndAlso Not EsCadenaSoloLetras(_DNI.CodigoPaisOCRB) Then
                ErroresEsperados = 1
                _DNI.NumerDocumentoOCRB = STRCAD.Substring(0, 8).Replace("<", "")
                _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(8, 1)
                _DNI.CodigoPaisOCRB = STRCAD.Substring(9, 3)
            End If
        End If

        _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(_DNI.DigitoControl1NumDocOCRB)

        If _DNI.CodigoPaisOCRB = "5SP" Then
            _DNI.CodigoPaisOCRB = "ESP"
        End If

        ' A "<" inside the birth date is skipped by reading 7 characters. Fields after it then
        ' move right by one.
        If STRCAD.Substring(13 - ErroresEsperados, 6).IndexOf("<") >= 0 Then
            _DNI.FechaNacimientoOCRB = STRCAD.Substring(13 - ErroresEsperados, 7).Replace("<", "")
            _DNI.FechaNacimientoOCRB = DarFormatoFeccha(ArreglarPosibleNumero(_DNI.FechaNacimientoOCRB), True)
            ErroresEsperados -= 1
        Else
            _DNI.FechaNacimientoOCRB = DarFormatoFeccha(ArreglarPosibleNumero(STRCAD.Substring(13 - ErroresEsperados, 6)), True)
        End If
        Dim datetest As Date
        ' When the formatted birth date does not parse, it is re-read one position further right
        ' and the shift moves again. Date.TryParse uses the current culture.
        If Not Date.TryParse(_DNI.FechaNacimientoOCRB, datetest) Then
            _DNI.FechaNacimientoOCRB = DarFormatoFeccha(STRCAD.Substring(14 - ErroresEsperados, 6), True)
            ErroresEsperados -= 1
        End If

        _DNI.SexoOCRB = STRCAD.Substring(20 - ErroresEsperados, 1)
        _DNI.SexoOCRB = _DNI.SexoOCRB.Replace("5", "F")
        ' Expiry date, read at 21 at shift 0, with the same 7-character skip of an embedded "<".
        If STRCAD.Substring(21 - ErroresEsperados, 6).IndexOf("<") >= 0 Then
            _DNI.FechaCaducidadOCRB = DarFormatoFeccha(ArreglarPosibleNumero(STRCAD.Substring(21 - ErroresEsperados, 7).Replace("<", "")), True)
        Else
            _DNI.FechaCaducidadOCRB = DarFormatoFeccha(ArreglarPosibleNumero(STRCAD.Substring(21 - ErroresEsperados, 6)), True)
            If Not Date.TryParse(_DNI.FechaCaducidadOCRB, datetest) Then
                ' A digit in the sex slot suggests misaligned fields. "1" becomes "F" and the
                ' expiry is retried at 22, then at 20.
                If IsNumeric(_DNI.SexoOCRB) Then
                    _DNI.SexoOCRB = _DNI.SexoOCRB.Replace("1", "F")
                    _DNI.FechaCaducidadOCRB = DarFormatoFeccha(ArreglarPosibleNumero(STRCAD.Substring(22 - ErroresEsperados, 6)), True)
                    If Not Date.TryParse(_DNI.FechaCaducidadOCRB, datetest) Then
                        _DNI.FechaCaducidadOCRB = DarFormatoFeccha(ArreglarPosibleNumero(STRCAD.Substring(20 - ErroresEsperados, 6)), True)
                    End If
                Else
                    ' Sex is non-numeric and the date failed, so the expiry is re-read one
                    ' position left and later reads shift right.
                    _DNI.FechaCaducidadOCRB = DarFormatoFeccha(ArreglarPosibleNumero(STRCAD.Substring(20 - ErroresEsperados, 6)), True)
                    ErroresEsperados -= 1
                End If
            End If
        End If

        'En el 2016 se hacen pasaportes con 45 caracteres en la 2da linea ICaO

        If STRCAD.Length = 44 Then
            ' A 44-character line takes characters 28 to 41 as the support number. Lines shorter
            ' than 34 leave NumeroSoporte unchanged.
            _DNI.NumeroSoporte = STRCAD.Substring(28, 14)
        ElseIf STRCAD.Length = 45 Then
            ' At 45 characters the number normally starts at 29. Starting one earlier, with an "A"
            ' at 28 and no "<" third from the end, picks up the variant noted below.
            If STRCAD.Substring(STRCAD.Length - 3, 1) <> "<" AndAlso STRCAD.Substring(STRCAD.Length - 17, 1) = "A" Then
                'En el 2017 algunos pasaportes muy nuevos tienen esto: FIN del cód ICAO<<FIN<<<<<<< PRINCIPIO<A<<<<<<<< Para evitalos
                _DNI.NumeroSoporte = STRCAD.Substring(STRCAD.Length - 17, 14)
            Else
                _DNI.NumeroSoporte = STRCAD.Substring(STRCAD.Length - 16, 14)
            End If
        ElseIf STRCAD.Length >= 34 Then
            ', Antes del 2016, sobre todo para los pasapoertes de la municipalidad y algún otro pais

            _DNI.NumeroSoporte = STRCAD.Substring(STRCAD.Length - 16, 14)

        End If


        ' For 44 characters the date check digits follow each date, at 19 and 27 before any shift.
        ' Otherwise the last two characters give them.
        If STRCAD.Length = 44 Then
            ' Both digits use the shift that the date parsing left behind.
            _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(19 - ErroresEsperados, 1))
            _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(27 - ErroresEsperados, 1))
        Else
            _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(STRCAD.Length - 2, 1))
            _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(STRCAD.Length - 1, 1))
        End If

        ' Reaching this line means every fixed offset was in range. Field values are not validated
        ' against their check digits here.
        lRes = True

        Return lRes
    End Function


#End Region

End Class
