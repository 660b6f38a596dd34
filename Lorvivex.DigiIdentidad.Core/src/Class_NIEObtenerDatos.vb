' Turns the cleaned OCR lines of an identity card into the fields of one obmezaDocumentoIdentidad,
' which the constructor stores in _DNI and every method then reads and writes. ObtenerDatos_NIEA
' walks the front-side lines top to bottom and skips header and number lines. It sorts each
' remaining line by its shape into name, nationality and birth date, address, locality, province,
' document number, or expiry and sex, and fills each field only while it is still empty.
' ObtenerDatos_NIEA_Numero scans the lines bottom-up for the number alone. ObtenerDatos_NIEB finds
' the lines containing "<" and hands them to the line helpers that cut fixed positions. Because
' the fields are shared and tested for emptiness, what an earlier call or an earlier line has
' already set decides how later lines are classified.
Imports ObmezaAgent

Friend Class Class_NIEObtenerDatos

    ''' <summary>
    ''' The document that receives every parsed field. It is assigned only in the constructor and
    ''' never replaced, so several parsing calls on one instance accumulate into the same object.
    ''' </summary>
    Private Property _DNI As obmezaDocumentoIdentidad


    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="DNI"></param>
    ''' <remarks></remarks>
    Sub New(ByVal DNI As Object)
        ' The argument is typed Object and converted on assignment, so an object that is not a
        ' obmezaDocumentoIdentidad fails here with an InvalidCastException.
        _DNI = DNI
    End Sub
    ''' <summary>
    ''' Fills _DNI from front-side lines in reading order. When bObtenerDNi is False, number-shaped
    ''' lines are only skipped and NumerDocumentoCaraA is not read from the lines. The Resultado is
    ''' created with Codigo Correcto and no path changes that code, so callers learn what was found
    ''' only by inspecting _DNI.
    ''' </summary>
    Public Function ObtenerDatos_NIEA(arrOCRLimp() As String, _
                                      Optional bObtenerDNi As Boolean = True) As Resultado

        Dim Correcto As New Resultado
        Dim sland As String = ""
        Correcto.Codigo = EResultado.Correcto
        Dim contlinea As Integer = 0
        Dim bExisteLinea As Boolean = False
        Dim bEncontrado As Boolean = False
        Dim Lin As Integer = 0
        Dim colImpresiones As New Collection
        Dim OCR As String = ""


        ' Any exception ends the parsing silently and the fields set so far remain in _DNI. One
        ' example is reading arrOCRLimp past its last index after the skips have advanced Lin too
        ' far.
        Try

            '----------------------------------------------------------------------------------------------------------------------------------------
            '------------------   ERASER DE TODO ANTES DEL NUMERO DE DOCUMENTO -----------------------------------------------------
            '----------------------------------------------------------------------------------------------------------------------------------------

            '1 saltar si tiene menos de 6
            If arrOCRLimp(0).Length < 6 OrElse arrOCRLimp(0).Contains("NOMBRE") Then Lin += 1
            '2 saltar si tiene menos de 4
            If arrOCRLimp(Lin).Length < 4 OrElse arrOCRLimp(Lin).Contains("    ") Then Lin += 1
            '2 SALTAR EL NUMERO DE DOCUMENTO
            If arrOCRLimp(Lin).Length >= 8 AndAlso arrOCRLimp(Lin).Length <= 9 Then
                ' A line of 8 or 9 characters counts as a document number when its last two
                ' characters are numeric or it starts with "E". For example, "12345678" (ending
                ' "78") is skipped. "X1234567L" (ending "7L", starting "X") is kept and reaches
                ' the NIE test below.
                If IsNumeric(arrOCRLimp(Lin).Substring(arrOCRLimp(Lin).Length - 2, 2)) OrElse arrOCRLimp(Lin)(0) = "E" Then
                    Lin += 1
                End If
            End If
            '2 coger el nombre completo
            sland = Trim(arrOCRLimp(Lin))
            ' OCR is the space-free form used for length and letter tests, while sland keeps its
            ' spaces for the values stored in fields.
            OCR = sland.Replace(" ", "")
            'Buscar el NIE. para evitar error coger causa numero de documento
            If bObtenerDNi AndAlso OCR.Length >= 8 AndAlso OCR.Length <= 9 Then
                ' A NIE is accepted here when its first character occurs in the text returned by
                ' ModBasNIF.ListaLetrasNIE and its last character is a letter. bEncontrado then
                ' records that the number came from the top of the card, and this later changes
                ' how the expiry line is read.
                If ModBasNIF.ListaLetrasNIE(", ").IndexOf(OCR.Substring(0, 1)) >= 0 AndAlso
                     Char.IsLetter(OCR.Substring(OCR.Length - 1, 1)) Then
                    bEncontrado = True
                    _DNI.NumerDocumentoCaraA = OCR
                    Lin += 1
                    ' The line after the NIE is also skipped when it has 8 or 9 characters ending
                    ' in two digits, so a second number-shaped line does not become the holder's
                    ' name.
                    If arrOCRLimp(Lin).Length >= 8 AndAlso arrOCRLimp(Lin).Length <= 9 AndAlso
                            IsNumeric(arrOCRLimp(Lin).Substring(arrOCRLimp(Lin).Length - 2, 2)) Then Lin += 1


                End If
            End If


            'modificacion 02-12-2022
            If Not bObtenerDNi AndAlso sland.Length > 9 AndAlso IsNumeric(sland) Then
                ' Without number extraction, an all-numeric line longer than 9 characters at this
                ' position is stepped over instead of becoming the name.
                Lin += 1
            End If


            ' Lin may have moved since the previous read, so both forms are recomputed before the
            ' last all-digits skip.
            sland = Trim(arrOCRLimp(Lin))
            OCR = sland.Replace(" ", "")

            ' A line that is numeric once spaces are removed is not used as a name, so the loop
            ' starts on the following line.
            If IsNumeric(OCR) Then Lin += 1

            ' Each pass classifies one line. The checks run in a fixed order and each acts only
            ' while bExisteLinea is False, so the first matching category consumes the line. That
            ' order is name, nationality and birth date, address, locality, province, NIE, expiry
            ' and sex, then fallback NIE. It lets a loose test such as "letters only" tell
            ' locality from province, because the earlier field is already filled.
            Do While Lin <= arrOCRLimp.GetUpperBound(0)
                sland = Trim(arrOCRLimp(Lin))
                OCR = sland.Replace(" ", "")

                ' The first line of at least 5 characters becomes the name. contlinea then stays
                ' 1, so this branch runs once per call.
                If contlinea = 0 And sland.Length >= 5 Then
                    _DNI.NombrePropioBis = sland.Trim
                    contlinea = 1

                    ' The Lin < upper-bound guard keeps Lin + 1 inside the array. A following
                    ' letters-only line is taken as the second surname and consumed by advancing
                    ' Lin here, in addition to the increment at the end of the pass.
                    If Lin < arrOCRLimp.GetUpperBound(0) AndAlso EsCadenaSoloLetras(arrOCRLimp(Lin + 1)) Then
                        _DNI.NombreApellidoSegundoBis = arrOCRLimp(Lin + 1)
                        Lin += 1
                    End If

                    bExisteLinea = True
                End If

                ' La nacionalidad y la fecha de nacimiento
                If bExisteLinea = False Then
                    ' Only one line receives nationality and birth date: the first unconsumed line
                    ' longer than 6 characters while FechaNacimientoCaraA is empty. Since the name
                    ' line is already consumed, this is the line after the name when that line is
                    ' long enough.
                    If String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) Then
                        If sland.Length > 6 Then
                            sland = ModFuncionesCadenas.LimpiarSuciedadAlInicioDomicilioPermisoRes(sland)
                            AsignarNacionalidadyFecNac_NIE(sland)

                            bExisteLinea = True
                        End If
                    End If
                End If

                ' Fragments of fewer than 4 non-space characters are consumed without being
                ' assigned, so they cannot become an address, locality or number.
                If OCR.Length < 4 Then bExisteLinea = True

                ' El domicilio
                If bExisteLinea = False Then
                    If String.IsNullOrEmpty(_DNI.Domicilio) Then
                        ' A line is taken as the address when EsCadenaDomicilio accepts its
                        ' cleaned form, or when it is longer than 12 characters and not letters
                        ' only, such as a street with a house number.
                        If ModFuncionesCadenas.EsCadenaDomicilio(ModFuncionesCadenas.LimpiarSuciedadAlInicioDomicilioPermisoRes(sland), False) OrElse
                       (Not ModFuncionesCadenas.EsCadenaSoloLetras(sland) AndAlso sland.Length > 12) Then
                            _DNI.Domicilio = ModFuncionesCadenas.LimpiarSuciedadAlInicioDomicilioPermisoRes(sland)
                            bExisteLinea = True

                            ' One continuation line is appended when it looks like an address, or
                            ' when it is not pure letters or is only consonants. The second kind
                            ' is excluded when it has 8 or 9 non-space characters and starts with
                            ' a letter. That exclusion keeps a trailing NIE such as "X1234567L"
                            ' out of the address so the NIE check further down can still claim it.
                            If Lin < arrOCRLimp.GetUpperBound(0) AndAlso (ModFuncionesCadenas.EsCadenaDomicilio(arrOCRLimp(Lin + 1), True) OrElse
                           ((Not ModFuncionesCadenas.EsCadenaSoloLetras(ModFuncionesCadenas.LimpiarSuciedadAlInicioDomicilioPermisoRes(arrOCRLimp(Lin + 1))) OrElse ModFuncionesCadenas.EsCadenaSoloLetrasConsonantes(arrOCRLimp(Lin + 1))) AndAlso
                                 ((arrOCRLimp(Lin + 1).Replace(" ", "").Length <> 9 AndAlso arrOCRLimp(Lin + 1).Replace(" ", "").Length <> 8) OrElse Not Char.IsLetter(arrOCRLimp(Lin + 1).Chars(0))))) Then
                                _DNI.Domicilio &= " " & arrOCRLimp(Lin + 1)
                                Lin += 1
                            End If
                        End If
                    End If
                End If

                ' A letters-only line not claimed as an address becomes the locality. The next
                ' letters-only line then falls through to the province check, because Localidad is
                ' no longer empty.
                If bExisteLinea = False Then
                    If String.IsNullOrEmpty(_DNI.Localidad) Then
                        If EsCadenaSoloLetras(ModFuncionesCadenas.LimpiarSuciedadAlInicioDomicilioPermisoRes(sland)) Then
                            _DNI.Localidad = ModFuncionesCadenas.LimpiarSuciedadAlInicioDomicilioPermisoRes(sland)
                            bExisteLinea = True
                        End If
                    End If
                End If


                'buscamos la provincia
                If bExisteLinea = False Then
                    If String.IsNullOrEmpty(_DNI.Provincia) Then
                        If EsCadenaSoloLetras(sland) Then
                            AsignarProvincia_NIECaraA(sland)
                            bExisteLinea = True
                        End If

                    End If
                End If

                'NIE suele estar al principio, pero puede estar al final
                If bObtenerDNi AndAlso bExisteLinea = False Then
                    If String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then
                        ' A NIE printed at the bottom is recognised by 9 non-space characters
                        ' beginning and ending with a letter. Because OCR has 9 characters, sland
                        ' is not empty when Chars(0) is read.
                        If OCR.Length = 9 AndAlso Char.IsLetter(sland.Chars(0)) AndAlso
                                        Char.IsLetter(sland.Chars(sland.Length - 1)) Then
                            _DNI.NumerDocumentoCaraA = sland.Replace(" ", "")
                            If _DNI.NumerDocumentoCaraA.Length = 9 Then
                                ' Normalises the 9 characters by position: characters 0 and 8 go
                                ' through ArreglarPosibleLetras and characters 1 to 7 through
                                ' ArreglarPosibleNumero. For example, "X1234567L" is split into
                                ' "X", "1234567" and "L".
                                _DNI.NumerDocumentoCaraA = ArreglarPosibleLetras(_DNI.NumerDocumentoCaraA.Substring(0, 1)) & ArreglarPosibleNumero(_DNI.NumerDocumentoCaraA.Substring(1, 7)) & ArreglarPosibleLetras(_DNI.NumerDocumentoCaraA.Substring(8, 1))
                            End If
                            bExisteLinea = True
                        End If
                    End If
                End If

                'modificacion 17-02-2023
                ' La fecha de caducidad y el sexo en una línea
                If Not (bExisteLinea) AndAlso String.IsNullOrEmpty(_DNI.FechaCaducidad) Then
                    ' Any remaining line reaches this branch while FechaCaducidad is empty. If the
                    ' NIE was not found at the top, numbers are wanted and this is the last line,
                    ' the line is read as tokens whose leading parts are appended to
                    ' NumerDocumentoCaraA. Otherwise it is read as an expiry date followed by sex.
                    If Not bEncontrado AndAlso bObtenerDNi AndAlso Lin = arrOCRLimp.GetUpperBound(0) Then
                        AsignarFechaCadySexo_NIECaraA(sland, True)
                    Else
                        AsignarFechaCadySexo_NIECaraA(sland, False)
                    End If
                    bExisteLinea = True
                End If


                ' Last resort for the number: once the expiry is set, the next unconsumed line,
                ' with spaces removed, becomes NumerDocumentoCaraA whatever its shape. It is
                ' normalised by position when it has 9 characters.
                If bObtenerDNi AndAlso bExisteLinea = False Then
                    If String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then
                        _DNI.NumerDocumentoCaraA = sland.Replace(" ", "")
                        If _DNI.NumerDocumentoCaraA.Length = 9 Then
                            _DNI.NumerDocumentoCaraA = ArreglarPosibleLetras(_DNI.NumerDocumentoCaraA.Substring(0, 1)) & ArreglarPosibleNumero(_DNI.NumerDocumentoCaraA.Substring(1, 7)) & ArreglarPosibleLetras(_DNI.NumerDocumentoCaraA.Substring(8, 1))
                        End If
                        bExisteLinea = True
                    End If
                End If


                If bExisteLinea = False Then
                    ' Lines that no branch claimed are gathered here.
                    colImpresiones.Add(sland)
                End If

                ' The reset and advance happen even after a branch consumed Lin + 1, so those
                ' paths move two lines in one pass.
                bExisteLinea = False
                Lin += 1

            Loop

            For Each imp In colImpresiones
                sland = imp
            Next

            'arreglar si tiene más huecos una fecha
            _DNI.FechaNacimientoCaraA = SolucionarProblemadelCuatro(_DNI.FechaNacimientoCaraA)
            _DNI.FechaCaducidad = SolucionarProblemadelCuatro(_DNI.FechaCaducidad)
        Catch ex As Exception
        End Try

        Return Correcto
    End Function
    ''' <summary>
    ''' Looks for the document number alone, scanning from the last line upwards, and overwrites
    ''' NumerDocumentoCaraA with the first line that qualifies. Like ObtenerDatos_NIEA, it swallows
    ''' exceptions and returns Codigo Correcto.
    ''' </summary>
    Friend Function ObtenerDatos_NIEA_Numero(arrOCRLimp() As String) As Resultado

        Dim Correcto As New Resultado
        Dim OCR As String = ""
        Dim sLand As String = ""
        Correcto.Codigo = EResultado.Correcto
        Dim b As Boolean = False
        Dim contliena As Integer = arrOCRLimp.GetUpperBound(0)
        Dim colImpresiones As New Collection

        Try

            'Buscamos de abajo a arriba el número de documento
            Do While contliena >= 0

                ' Spaces and line feeds are removed before measuring, so "X 1234567 L" counts as 9
                ' characters.
                sLand = arrOCRLimp(contliena).Replace(" ", "").Replace(vbLf, "").Trim

                ' The first line from the bottom with at least 7 characters is the number, and
                ' lines of up to 10 characters are kept as they are. Longer lines are cut: one
                ' ending in "/X" keeps its first 8 characters plus "A", and any other keeps its
                ' first 9. For example, "X1234567L<<<" gives "X1234567L". Exit Do stops the scan
                ' at that line.
                If Not b AndAlso sLand.Length >= 7 Then
                    If sLand.Length <= 10 Then
                        _DNI.NumerDocumentoCaraA = sLand
                    Else
                        If sLand.EndsWith("/X") Then
                            sLand = Trim(sLand.Substring(0, 8)) & "A"
                        Else
                            sLand = Trim(sLand.Substring(0, 9))
                        End If
                        _DNI.NumerDocumentoCaraA = sLand
                    End If
                    b = True
                    Exit Do
                End If

                ' Lines passed over on the way up that have more than 2 characters are collected.
                If Not b AndAlso sLand.Replace(" ", "").Length > 2 Then
                    colImpresiones.Add(sLand)
                End If

                b = False
                contliena -= 1
            Loop

            'rescatar el número de documento de estas líneas
            If String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then
                ' Collected lines are visited in bottom-up order, and each match overwrites the
                ' previous one. Lines of 7 or 8 characters are taken whole, and lines of 9 or 10
                ' keep their last 9 characters.
                For Each line In colImpresiones
                    sLand = line
                    OCR = sLand.Replace(" ", "")
                    If OCR.Length = 8 Or OCR.Length = 7 Then
                        _DNI.NumerDocumentoCaraA = OCR
                    ElseIf OCR.Length > 8 And OCR.Length < 11 Then

                        OCR = Right(OCR, 9)
                        _DNI.NumerDocumentoCaraA = OCR
                    End If

                Next

            End If

            _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoCaraA.Trim

        Catch ex As Exception
        End Try

        Return Correcto
    End Function
    Public Function ObtenerDatos_NIEB(arrOCRLimp() As String) As Resultado

        Dim Correcto As New Resultado
        Dim sland As String = ""
        Correcto.Codigo = EResultado.Correcto
        Dim contlinea As Integer = 0
        Dim bExisteLinea As Boolean = False
        Dim Lin As Integer = 0
        Dim colImpresiones As New Collection
        Dim Control As Integer = 0

        Try

            'SI ES ICAO
            If arrOCRLimp(0).IndexOf("<") > 0 AndAlso arrOCRLimp(1).IndexOf("<") > 0 Then
                'rellenamos los datos que encontramos
                If Not AsignarPrimeraLineaICAO_PResidencia(arrOCRLimp(0)) Then
                    contlinea += 1
                End If
                If Not AsignarSegundaLineaICaODniB(arrOCRLimp(1)) Then
                    contlinea += 1
                End If
                If Not AsignarTerceraLineaICaODniB(arrOCRLimp(2)) Then
                    contlinea += 1
                End If

                'leer las demás líneas
                For i As Integer = 3 To arrOCRLimp.GetUpperBound(0)
                Next

            Else
                ' Bottom-up search: the lowest line with "<" after position 0 is treated as the
                ' name line. Control then becomes non-zero, so no higher line is parsed as a name
                ' line again.
                Lin = arrOCRLimp.GetUpperBound(0)

                Do While Lin >= 0
                    sland = Trim(arrOCRLimp(Lin))
                    If Control = 0 And sland.IndexOf("<") > 0 Then
                        Control = 1
                        AsignarTerceraLineaICaODniB(sland)
                        bExisteLinea = True

                        'miramos si tiene una lineas más por encima
                        If Lin - 2 >= 0 AndAlso arrOCRLimp(Lin - 1).IndexOf("<") > 0 Then
                            AsignarSegundaLineaICaODniB(arrOCRLimp(Lin - 1))
                            If arrOCRLimp(Lin - 2).IndexOf("<") > 0 Then
                                AsignarPrimeraLineaICAO_PResidencia(arrOCRLimp(Lin - 2))
                                Lin -= 2
                                Control = 3
                            Else
                                Lin -= 1
                                Control = 2
                            End If
                        End If
                    End If

                    If bExisteLinea = False Then
                        bExisteLinea = True
                    End If

                    bExisteLinea = False
                    Lin -= 1
                Loop
            End If

        Catch ex As Exception

        End Try

        Return Correcto
    End Function
    ''' <summary>
    ''' Stores the date returned by ObtenerFechas_eDniCarA as the birth date. It returns True only
    ''' when that text is non-empty and leaves the previous value otherwise.
    ''' </summary>
    Private Function AsignarFechaNac_eDniCaraA(strcad As String) As Boolean
        Dim b As Boolean = False
        Dim sFec As String = ""

        sFec = ObtenerFechas_eDniCarA(strcad)

        If sFec <> "" Then
            _DNI.FechaNacimientoCaraA = sFec
            b = True
        End If

        Return b

    End Function
    ''' <summary>
    ''' Same pattern as AsignarFechaNac_eDniCaraA, writing FechaCaducidad instead.
    ''' </summary>
    Private Function AsignarFechaCad_eDniCaraA(strcad As String) As Boolean

        Dim b As Boolean = False
        Dim sFec As String = ""

        sFec = ObtenerFechas_eDniCarA(strcad)

        If sFec <> "" Then
            _DNI.FechaCaducidad = sFec
            b = True
        End If

        Return b
    End Function
    Private Function AsignarPadres_eDniB(STRCAD As String) As Boolean
        Dim b As Boolean = False
        Dim S As String = ""

        ' Inputs of 3 characters or fewer leave NombrePadres untouched.
        If STRCAD.Length <= 3 Then Return b

        STRCAD = LimpiarTituloPadresSexoDniB(STRCAD)
        S = STRCAD
        ' After the title is removed, OCR renderings of the separator between the two names become
        ' " / ", so "AAA I BBB" reads "AAA / BBB". The replacements need the surrounding spaces,
        ' so a lone "I" inside a word is kept.
        S = S.Replace(" I ", " / ")
        S = S.Replace(" 1 ", " / ")
        S = S.Replace(" ¡", " / ")

        _DNI.NombrePadres = QuitarAcentosLeidosOCR(S)
        _DNI.NombrePadres = ArreglarSilabas(_DNI.NombrePadres)

        ' b is never set, so the return value is False whether or not NombrePadres was written.
        Return b
    End Function
    Private Function AsignarProvinciaDniB(STRCAD As String) As Boolean
        Dim b As Boolean = False
        Dim sSub As String = ""
        Dim n As Integer = 0


        ' Drops the last word, then looks at the word before it, taken with its leading space;
        ' when EsCadenaSoloLetras rejects that word, it is dropped too. With "MADRID X1 ABC", the
        ' first cut gives "MADRID X1", and if " X1" is rejected, STRCAD.Substring(0, 7) gives
        ' "MADRID". A string with no space is kept whole.
        n = STRCAD.LastIndexOf(" ")
        If n >= 0 Then
            sSub = STRCAD.Substring(0, n).Trim
            n = sSub.LastIndexOf(" ")
            If n >= 0 Then
                'El penúltimo nombre de la provincia es bastante corto. Para evitar que se quede solo una letra
                If Not EsCadenaSoloLetras(sSub.Substring(n, sSub.Length - n)) Then
                    sSub = STRCAD.Substring(0, n + 1).Trim
                End If
            End If
        Else
            sSub = STRCAD.Trim
        End If

        ' The return value reports whether the final text is letters only, but Provincia is
        ' written in every case.
        If EsCadenaSoloLetras(sSub) Then b = True

        _DNI.Provincia = ArreglarInicioLocyProvincia(sSub)

        Return b
    End Function
    ''' <summary>
    ''' Parses the dates-and-sex machine line, and the position of the first "&lt;" tells which
    ''' layout the OCR produced. 18 is the regular one: birth date at 0–5, its check digit at 6, sex
    ''' at 7, expiry at 8–13, its check digit at 14 and country at 15–17, with the overall check
    ''' digit as the last character. True is returned only on paths that read that final check
    ''' digit.
    ''' </summary>
    Private Function AsignarSegundaLineaICaODniB(STRCAD As String) As Boolean
        Dim b As Boolean = False
        Dim n As Integer = 0

        If String.IsNullOrEmpty(STRCAD) Then Return b

        STRCAD = STRCAD.Replace(" ", "")

        'corregir los que detecta la M como IVI

        If STRCAD.Length > 11 Then
            ' With spaces gone, an "IVI" at the sex position (index 7) is collapsed to "M",
            ' shifting the rest left by two. For example, "8001015IVI3001012ESP<<" becomes
            ' "8001015M3001012ESP<<".
            If STRCAD.Substring(7, 3) = "IVI" Then
                STRCAD = STRCAD.Substring(0, 7) & "M" & STRCAD.Substring(10, STRCAD.Length - 10)
            End If
        End If

        ' On lines over 30 characters, every "IVI" is collapsed. "/IVI" is replaced with "7M"
        ' first, so that form does not end up as "/M".
        If STRCAD.Length > 30 Then
            STRCAD = STRCAD.Replace("/IVI", "7M")
            STRCAD = STRCAD.Replace("IVI", "M")
        End If


        'obtener la primera posición del arroba
        n = STRCAD.IndexOf("<")
        If n = -1 Then Return b

        Select Case n
            Case 18
                _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                _DNI.CodigoPaisOCRB = ArreglarPosibleLetras(STRCAD.Substring(15, 3))
                _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                b = True
            ' When the first "<" is at 15–17, the country is read after it. If those three
            ' characters are "<<<", the country comes from the three characters before "<", and
            ' sex and expiry are read one place further left with no birth-date check digit. At
            ' 8–14, only birth date, check digit and sex are kept, and a numeric sex is replaced
            ' by "M". At 6 or 7, only the birth date is kept, and below 6 nothing is written.
            Case Is < 18
                If n >= 15 Then
                    _DNI.CodigoPaisOCRB = ArreglarPosibleLetras(STRCAD.Substring(n + 1, 3))
                    If _DNI.CodigoPaisOCRB = "<<<" Then
                        _DNI.CodigoPaisOCRB = ArreglarPosibleLetras(STRCAD.Substring(n - 3, 3))
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.SexoOCRB = STRCAD.Substring(6, 1)
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(13, 1))
                    Else

                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                    End If

                ElseIf n >= 8 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    _DNI.SexoOCRB = ArreglarPosibleLetras(STRCAD.Substring(7, 1))
                    If IsNumeric(_DNI.SexoOCRB) Then _DNI.SexoOCRB = "M"

                ElseIf n >= 6 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                End If

            ' A first "<" at 20 makes the birth date take 7 characters, sets sex to "M" and starts
            ' the expiry at 10. At 19, digits at 7–8 set sex to "M" and start the expiry at 9.
            ' Otherwise, a letter at 8 is taken as the sex, with the birth date at 0–6.
            Case 19, 20
                If n = 20 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                    _DNI.SexoOCRB = "M"
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(10, 6))
                    _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(16, 1))
                    _DNI.CodigoPaisOCRB = STRCAD.Substring(17, 3)
                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                    b = True
                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                ElseIf n = 19 Then
                    If IsNumeric(STRCAD.Substring(7, 2)) Then
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = "M"
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        b = True
                    ElseIf Char.IsLetter(STRCAD(8)) Then
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                        _DNI.SexoOCRB = STRCAD(8)
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        b = True
                    End If
                End If

        End Select


        Return b

    End Function
    ''' <summary>
    ''' Parses the name line of the machine block. Text after the first "&lt;&lt;" becomes the given
    ''' name, and the part before it is split on "&lt;" into surname words. A line without "&lt;" is
    ''' rejected before any field is touched.
    ''' </summary>
    Private Function AsignarTerceraLineaICaODniB(STRCAD As String) As Boolean
        Dim B As Boolean = False
        Dim sSub As String = ""
        Dim STR() As String = Nothing
        Dim n As Integer = 0

        If String.IsNullOrEmpty(STRCAD) Then Return B
        n = STRCAD.IndexOf("<")
        If n = -1 Then Return B 'ya que esta línea siempre tiene que tener el arroba

        STRCAD = STRCAD.Replace(" ", "")

        ' EstaNombreCompletoMRZ records whether the line still ends in filler "<" after spaces are
        ' removed.
        If STRCAD.EndsWith("<") Then
            _DNI.EstaNombreCompletoMRZ = True
        Else
            _DNI.EstaNombreCompletoMRZ = False
        End If


        n = STRCAD.IndexOf("<<")

        If n >= 0 Then 'Tiene una doble flecha luego es posible saber quien es el apellido
            ' The given name is cut from n, so the "<<" itself and any filler become spaces and
            ' are trimmed. For example, "AAA<BBB<<CCC<DDD" gives "CCC DDD".
            sSub = STRCAD.Substring(n, STRCAD.Length - n)
            sSub = sSub.Replace("<", " ").Trim
            _DNI.NombrePropioCaraOCRB = sSub

            STR = STRCAD.Substring(0, n).Split("<")

            ' Surname words are mapped by count. Two become the first and second surname, so
            ' "AAA<BBB" gives AAA and BBB. One is the first surname only. More than three make the
            ' last word the second surname and join the rest into the first.
            Select Case STR.Length
                Case 2
                    _DNI.NombreApellidoPrimeroOCRB = STR(0)
                    _DNI.NombreApellidoSegundoOCRB = STR(1)
                    B = True

                ' With three words, the middle one goes with the second surname when EsArticulo
                ' accepts it, otherwise with the first. In the second case,
                ' NombreApellidoPrimeroConfianza is set to 22 when the first word is not an
                ' article either. This case leaves B False.
                Case 3
                    _DNI.NombreApellidoSegundoOCRB = STR(2)
                    _DNI.NombreApellidoPrimeroOCRB = STR(0)

                    If EsArticulo(STR(1)) Then
                        _DNI.NombreApellidoSegundoOCRB = STR(1) & " " & STR(2)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = STR(0) & " " & STR(1)
                        If Not EsArticulo(STR(0)) Then
                            _DNI.NombreApellidoPrimeroConfianza = 22
                        End If

                    End If
                Case Is < 2
                    _DNI.NombreApellidoPrimeroOCRB = STR(0)
                    B = True
                Case Is > 3
                    '15109_20150720154048_0001

                    _DNI.NombreApellidoSegundoOCRB = STR(STR.GetUpperBound(0))
                    _DNI.NombreApellidoPrimeroOCRB = STR(0)
                    For i As Integer = 1 To STR.GetUpperBound(0) - 1
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & STR(i)
                    Next
                    B = True
            End Select

        Else  'Si es una cadena completa
            ' Without "<<", words are read left to right. Article words are added to the first
            ' surname until a non-article word closes it; the next word starts the second surname
            ' and all later words are appended to it. When no word is an article,
            ' "AAA<BBB<CCC<DDD" yields "AAA BBB" and "CCC DDD".
            STR = STRCAD.Split("<")
            _DNI.NombreApellidoPrimeroOCRB = STR(0)
            n = 0

            For i As Integer = 1 To STR.GetUpperBound(0)
                If n = 0 Then
                    If EsArticulo(STR(i)) Then
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & STR(i)

                    Else
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & STR(i)
                        n = 1
                    End If
                ElseIf n = 1 Then
                    _DNI.NombreApellidoSegundoOCRB = STR(i)
                    B = True
                    n = 2

                Else
                    _DNI.NombreApellidoSegundoOCRB &= " " & STR(i)


                End If

            Next


        End If

        ' When both surnames are set, a final word of at most 3 letters in the first surname that
        ' EsArticulo accepts is moved to the front of the second. If there are at least three
        ' words, a preceding article word moves with it, so "AAA DE" plus "BBB" becomes "AAA" and
        ' "DE BBB". Both surnames are tested as stored in _DNI, so values left by an earlier call
        ' also count.
        If Not String.IsNullOrEmpty(_DNI.NombreApellidoSegundoOCRB) And
               Not String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroOCRB) Then

            'VER si el primer apellido puede tener un artículo delante
            n = _DNI.NombreApellidoPrimeroOCRB.LastIndexOf(" ")

            If n > 0 Then
                If _DNI.NombreApellidoPrimeroOCRB.Length - n <= 4 Then
                    'Tiene menos de 4 caracteres luego puede ser un artículo
                    STR = _DNI.NombreApellidoPrimeroOCRB.Split(" ")
                    If EsArticulo(STR(STR.GetUpperBound(0))) Then

                        _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(n, _DNI.NombreApellidoPrimeroOCRB.Length - n).Trim & " " & _DNI.NombreApellidoSegundoOCRB
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, n).Trim

                        If STR.Length >= 3 Then
                            If EsArticulo(STR(STR.GetUpperBound(0) - 1)) Then
                                _DNI.NombreApellidoSegundoOCRB = STR(STR.GetUpperBound(0) - 1) & " " & _DNI.NombreApellidoSegundoOCRB
                                _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, _DNI.NombreApellidoPrimeroOCRB.Length - STR(STR.GetUpperBound(0) - 1).Length)
                            End If
                        End If
                    End If

                End If
            End If

        End If


        ' All three name fields are normalised on every path that passes the "<" check, including
        ' when B is False.
        _DNI.NombrePropioCaraOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombrePropioCaraOCRB)
        _DNI.NombreApellidoPrimeroOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoPrimeroOCRB)
        _DNI.NombreApellidoSegundoOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoSegundoOCRB)


        Return B

    End Function
    ''' <summary>
    ''' Cleans an address in a fixed order before storing it in Domicilio: accent repair, then
    ''' syllable repair with trimming, then road-code repair.
    ''' </summary>
    Public Sub AsignarDomicio(ByVal scad As String)
        _DNI.Domicilio = QuitarAcentosLeidosOCR(scad)
        _DNI.Domicilio = ArreglarSilabas(_DNI.Domicilio).Trim
        _DNI.Domicilio = ArreglarCodigoVias(_DNI.Domicilio)
    End Sub
    Public Function EsCaraBLeidaenColumnas(ByVal arrLin() As String) As Boolean

        If arrLin.GetUpperBound(0) = 10 AndAlso EsLineaSexo(arrLin(6)) AndAlso arrLin(8).IndexOf("<") > 0 Then
            'Si estamos dentro de una cadena de este tipo, si está el carácter arroba, es porque el dni es español.
            EsCaraBLeidaenColumnas = True
        Else
            EsCaraBLeidaenColumnas = False
        End If


    End Function

    Private Function AsignarPrimeraLineaICAO_eDni(STRCAD As String) As Boolean
        Dim b As Boolean = False
        Dim sSub As String = ""

        ' With spaces and every "<" removed, the last 10 characters are read as a check digit, an
        ' 8-character number and a final letter. For example, "…512345678Z" gives check digit "5"
        ' and number "12345678Z". If 10 or fewer characters remain, the function returns False
        ' without writing.
        sSub = STRCAD.Replace(" ", "")
        sSub = sSub.Replace("<", "")
        If sSub.Length > 10 Then
            sSub = Right(sSub, 10)
            _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(Left(sSub, 1))
            _DNI.NumerDocumentoOCRB = ArreglarPosibleNumero(sSub.Substring(1, 8)) & ArreglarPosibleLetras(sSub.Substring(9, 1))
            b = True
        End If

        Return b

    End Function
    Private Function AsignarPaisNac(ByVal strcad As String) As Boolean

        Dim b As Boolean = False

        ' Text longer than 3 characters whose first 3 are not numeric is split into a trailing
        ' 3-character country code and the nation name. For example, "FRANCIAFRA" gives "FRA" and
        ' "FRANCIA". The nation is not trimmed, so "FRANCIA FRA" keeps a trailing space.
        If (strcad.Length > 3 And Not IsNumeric(strcad.Substring(0, 3))) Then

            _DNI.CodigoPaisCaraA = Right(strcad, 3)
            _DNI.CodigoPaisCaraA = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(_DNI.CodigoPaisCaraA))
            _DNI.Nacion = strcad.Substring(0, strcad.Length - 3)
            _DNI.Nacion = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(_DNI.Nacion))
            b = True

        End If
        Return b
    End Function
    Private Function AsignarFecha_Lugar_CodPaisNac(ByVal strcad As String) As Boolean
        Dim b As Boolean = False
        Dim sSub As String = ""
        Dim n As Integer = 0

        strcad = strcad.Trim

        If strcad.Length <= 5 Then Return b

        ' Finds the first space at index 5 or later by hopping from space to space. If there is
        ' none, it falls back to the first space after index 0. With "180792 SEVILLA SEV", the hop
        ' stops at 6, so the date part is "180792".
        Do Until n >= 5 Or n = -1
            n = strcad.IndexOf(" ", n + 1)
        Loop

        If n = -1 Then n = strcad.IndexOf(" ", 1) 'El primer carácter puede ser un espacio
        If n = -1 Then Return False

        sSub = strcad.Substring(0, n)
        ' si lo encontrado menos dos puede ser el número 18079219 en vez de 180792 que es lo más normal
        If sSub.Length < 5 Or sSub.Length > 9 Then
            b = False
        Else

            ' A date part of 5 to 9 characters, spaces included, is accepted; other lengths return
            ' False without writing. If more than 7 characters remain without spaces, a token of
            ' exactly 6 characters is preferred; otherwise the spaces are simply removed.
            If sSub.Replace(" ", "").Length > 7 Then
                'Puede que esté el día en medio y los hayan juntado al separarlos; de aquí sacamos: 1807 19

                Dim tokens() As String = Split(sSub, " ")
                For Each token As String In tokens
                    If token.Length = 6 Then
                        sSub = token
                        Exit For
                    End If
                Next
                If sSub.Length <> 6 Then
                    sSub = sSub.Replace(" ", "")
                End If


            Else
                sSub = sSub.Replace(" ", "")
            End If

            _DNI.FechaNacimientoCaraA = ArreglarPosibleNumero(sSub)

            ' The last 3 characters become ProvinciaNacimiento, and the text between the date and
            ' them becomes LugarNacimiento; in the example these are "SEV" and "SEVILLA". A True
            ' result requires that text to be longer than 3 characters, but the date and province
            ' are written either way.
            _DNI.ProvinciaNacimiento = Right(strcad, 3)
            _DNI.ProvinciaNacimiento = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(_DNI.ProvinciaNacimiento))
            'No tengo claro si es el código nacimiento o provincia
            _DNI.LugarNacimiento = strcad.Substring(n + 1, strcad.Length - n - 1)
            'Mirar el país de nacimiento
            If _DNI.LugarNacimiento.Length > 3 Then
                _DNI.LugarNacimiento = _DNI.LugarNacimiento.Substring(0, _DNI.LugarNacimiento.Length - 3).Trim
                _DNI.LugarNacimiento = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(_DNI.LugarNacimiento))
                b = True
            End If

        End If

        Return b

    End Function

    Private Function AsignarPrimeraLineaICAO_PResidencia(STRCAD As String) As Boolean
        Dim b As Boolean = False
        Dim sSub As String = ""
        Dim nNumDocOCRB As Integer = 0
        Dim nProximoArroba As Integer = 0

        ' Reads the number line of a residence card. Spaces are removed first, so all positions
        ' refer to the compact text. The first "<" must not be at index 0 and a second "<" must
        ' follow it, or False is returned with nothing written.
        STRCAD = STRCAD.Replace(" ", "")
        sSub = STRCAD

        nNumDocOCRB = sSub.IndexOf("<")
        If nNumDocOCRB <= 0 Then Return False

        If nNumDocOCRB < sSub.Length Then
            nProximoArroba = sSub.IndexOf("<", nNumDocOCRB + 1)
            If nProximoArroba <= 0 Then Return False
            ' When the first "<" lies beyond index 20 and the next follows within 3 places, the
            ' number is the 9 characters just before the first "<" and the check digit is the one
            ' before them. For example, a first "<" at 25 gives the check digit at 15 and the
            ' number at 16–24.
            If nNumDocOCRB > 20 AndAlso nProximoArroba - nNumDocOCRB <= 3 Then
                _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(sSub.Substring(nNumDocOCRB - 10, 1))
                sSub = sSub.Substring(nNumDocOCRB - 9, 9)
                If sSub.Length = 9 Then
                    ' A 9-character number starting with "0" or "O" gets a literal "0" in front,
                    ' and any other first character goes through ArreglarPosibleLetras. Numbers of
                    ' other lengths are stored raw and the result stays False.
                    If sSub(0) = "0" Or sSub(0) = "O" Then
                        _DNI.NumerDocumentoOCRB = "0" & ArreglarPosibleNumero(sSub.Substring(1, 7)) & ArreglarPosibleLetras(sSub.Substring(8, 1))
                    Else
                        _DNI.NumerDocumentoOCRB = ArreglarPosibleLetras(sSub.Substring(0, 1)) & ArreglarPosibleNumero(sSub.Substring(1, 7)) & ArreglarPosibleLetras(sSub.Substring(8, 1))
                    End If
                    b = True
                Else
                    _DNI.NumerDocumentoOCRB = sSub
                End If

            Else
                ' Otherwise, the check digit is the character before the first "<" and the number
                ' lies between the two. In "ABC5<X1234567L<<<", the check digit is "5" and the
                ' number is "X1234567L".
                _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(sSub.Substring(nNumDocOCRB - 1, 1))
                sSub = sSub.Substring(nNumDocOCRB + 1, nProximoArroba - nNumDocOCRB - 1)
                If sSub.Length = 9 Then
                    If sSub(0) = "0" Or sSub(0) = "O" Then
                        _DNI.NumerDocumentoOCRB = "0" & ArreglarPosibleNumero(sSub.Substring(1, 7)) & ArreglarPosibleLetras(sSub.Substring(8, 1))
                    Else
                        _DNI.NumerDocumentoOCRB = ArreglarPosibleLetras(sSub.Substring(0, 1)) & ArreglarPosibleNumero(sSub.Substring(1, 7)) & ArreglarPosibleLetras(sSub.Substring(8, 1))
                    End If
                    b = True
                Else
                    _DNI.NumerDocumentoOCRB = sSub
                End If
            End If
        End If

        ' For lines over 15 characters, NumeroSoporte is taken from positions 5–13. Lines over 30
        ' characters that do not start with "I" first lose their leading character. If the slice
        ' contains "<", the "<" characters are dropped and the character at 13 is appended.
        If STRCAD.Length > 15 Then
            'Puede ser que tenga el carácter I al principio
            If STRCAD.Length > 30 Then
                If Not STRCAD.StartsWith("I") Then STRCAD = STRCAD.Substring(1, STRCAD.Length - 1)
            End If
            _DNI.NumeroSoporte = STRCAD.Substring(5, 9)
            If Not String.IsNullOrEmpty(_DNI.NumeroSoporte) AndAlso _DNI.NumeroSoporte.Contains("<") Then
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("<", "") & STRCAD.Substring(13, 1)
            End If
        End If

        Return b

    End Function
    ''' <summary>
    ''' Por si lleno la línea con la fecha de caducidad, y la nacionalidad, mira que no haya metido el motivo de caducidad
    ''' </summary>
    ''' <param name="strcad"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EsLineaMotivoExpedicion(ByVal strcad As String) As Boolean
        Dim b As Boolean = False
        ' Strings of 8 characters or fewer and purely numeric ones are never treated as this line.
        ' Otherwise, any of the listed spellings, including OCR misreadings, anywhere in the text
        ' is enough.
        If strcad.Length <= 8 OrElse IsNumeric(strcad) Then Return b

        If strcad.IndexOf("RESIDENCIA") >= 0 OrElse strcad.IndexOf("RESDENCIA") >= 0 OrElse strcad.IndexOf("TRABAJO") >= 0 Then
            b = True
        ElseIf strcad.IndexOf("RESDEN") >= 0 OrElse strcad.IndexOf("RESDENCIA") >= 0 OrElse strcad.IndexOf("RESIDENCUX") >= 0 OrElse
            strcad.IndexOf("RESIQENCIA") >= 0 OrElse strcad.IndexOf("REQDENQA") >= 0 Then
            b = True
        End If
        Return b

    End Function
    ''' <summary>
    ''' Splits a line into nationality and birth date by spaces and writes both to _DNI. It returns
    ''' True for any non-empty input.
    ''' </summary>
    Private Function AsignarNacionalidadyFecNac_NIE(ByVal strcad As String) As Boolean
        Dim b As Boolean = False
        Dim MyTokens() As String = Nothing
        Dim n As Integer = 0
        Dim i As Integer = 0

        If String.IsNullOrEmpty(strcad) Then Return b

        MyTokens = strcad.Split(" ")


        ' A single token is a date when numeric and a nation when letters only. Otherwise, when
        ' longer than 8 characters, it is a nation followed by an 8-character date. A mixed token
        ' of 8 or fewer characters writes nothing.
        If MyTokens.Length = 1 Then
            '$102$752
            '$102$75205
            '$102$75209
            '$104$752
            b = False

            'Puede que esté la fecha directamente
            If IsNumeric(MyTokens(0)) Then
                _DNI.FechaNacimientoCaraA = MyTokens(0).Trim
            ElseIf EsCadenaSoloLetras(MyTokens(0)) Then

                _DNI.Nacion = MyTokens(0)

            Else

                If MyTokens(0).Length > 8 Then
                    _DNI.Nacion = MyTokens(0).Substring(0, MyTokens(0).Length - 8)
                    _DNI.FechaNacimientoCaraA = MyTokens(0).Substring(MyTokens(0).Length - 8, 8)
                End If
            End If

        ElseIf MyTokens.Length = 2 Then
            ' Two tokens are taken as nation then date, with no further checks.
            _DNI.Nacion = MyTokens(0).Trim
            _DNI.FechaNacimientoCaraA = MyTokens(1).Trim

        Else
            ' With three or more tokens, leading non-numeric tokens form the nation, and from the
            ' first numeric token on, all tokens are joined into the date. "COSTA RICA 01 02 1990"
            ' stops at n = 2 and gives "COSTA RICA" and "01021990". Without a numeric token, the
            ' loop ends with n past the upper bound and only the last token becomes the date.
            Dim sDil As String = ""
            Dim sFec As String = ""

            For n = 0 To MyTokens.GetUpperBound(0)
                If n = MyTokens.GetUpperBound(0) Then
                    sFec = MyTokens(n)
                Else
                    If IsNumeric(MyTokens(n)) Then
                        Exit For
                    Else
                        sDil = sDil & " " & MyTokens(n)
                    End If

                End If
            Next

            If n < MyTokens.GetUpperBound(0) Then
                For i = n To MyTokens.GetUpperBound(0)
                    sFec &= MyTokens(i)

                Next
            End If


            _DNI.Nacion = sDil.Trim
            _DNI.FechaNacimientoCaraA = sFec.Trim

        End If

        ' Both values pass through the letter or number correction only when non-empty, after
        ' whichever branch wrote them.
        If Not String.IsNullOrEmpty(_DNI.Nacion) Then
            _DNI.Nacion = ArreglarPosibleLetras(_DNI.Nacion)
        End If

        If Not String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) Then
            _DNI.FechaNacimientoCaraA = ArreglarPosibleNumero(_DNI.FechaNacimientoCaraA)
        End If

        b = True
        Return b

    End Function
    ''' <summary>
    ''' The "IXESP" and "IXESF" markers are stripped.
    ''' </summary>
    Private Function AsignarProvincia_NIECaraA(strcad As String) As Boolean
        Dim b As Boolean = False


        If String.IsNullOrEmpty(strcad) Then Return b

        'Miramos si viene IXES
        If strcad.IndexOf("IXESP") >= 0 Then
            ' An "IXESP" anywhere is removed and the rest trimmed, while "IXESF" is removed with
            ' trimming only when the line starts with it. Any other line is stored untrimmed, with
            ' an "IXESF" further in still removed.
            _DNI.Provincia = strcad.Replace("IXESP", "").Trim
        ElseIf strcad.IndexOf("IXESF") = 0 Then
            _DNI.Provincia = strcad.Replace("IXESF", "").Trim
        Else
            _DNI.Provincia = strcad.Replace("IXESF", "")
        End If

        b = True

        Return b

    End Function
    ''' <summary>
    ''' Método que busca la fecha en Cara B y el sexo
    ''' o las dos fechas seguidas en números
    ''' </summary>
    ''' <param name="strcad"></param>
    ''' <param name="bObtenerNie"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AsignarFechaCadySexo_NIECaraA(strcad As String, bObtenerNie As Boolean) As Boolean
        Dim b As Boolean = False
        Dim sFecCad As String = ""
        Dim sSexo As String = ""
        Dim MyTokens() As String = Nothing
        Dim n As Integer = 0
        Dim i As Integer = 0

        If String.IsNullOrEmpty(strcad) Then Return b

        ' Mode False: sex is the last two characters, trimmed later, and the expiry comes from
        ' ObtenerFechaNacDniCarB. If that returns "", the 8 characters after the first space are
        ' used when at least 9 characters remain from it, else the first 8 characters. For
        ' example, "20301231 M" gives "20301231" and "M".
        If Not bObtenerNie Then 'Buscamos la fecha de caducidad y el sexo
            sSexo = strcad.Substring(strcad.Length - 2, 2)
            sFecCad = ObtenerFechaNacDniCarB(strcad)

            If sFecCad = "" Then
                n = strcad.IndexOf(" ")
                If n > 0 And strcad.Length - n >= 9 Then
                    sFecCad = strcad.Substring(n + 1, 8).Trim
                End If
                If sFecCad = "" Then sFecCad = Left(strcad, 8)
            End If
        Else
            ' Mode True needs at least 4 tokens. The last token is the sex, the one before it is
            ' the expiry, the third from last is skipped, and every earlier token is appended to
            ' NumerDocumentoCaraA. For example, "X12 34567L 01012020 20301231 M" appends
            ' "X1234567L". With fewer tokens, both values stay empty.
            MyTokens = strcad.Split(" ")
            If MyTokens.Length >= 4 Then
                sSexo = MyTokens(MyTokens.GetUpperBound(0))
                sFecCad = MyTokens(MyTokens.GetUpperBound(0) - 1)

                For i = 0 To MyTokens.GetUpperBound(0) - 3
                    '20
                    '71 02 06
                    '20171003
                    _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoCaraA & MyTokens(i)

                Next

            End If
        End If


        ' FechaCaducidad and SexoCaraB are overwritten even when nothing was found: the date gets
        ' whatever ArreglarPosibleNumero returns for empty text, and the sex becomes empty.
        _DNI.FechaCaducidad = ArreglarPosibleNumero(sFecCad.Trim)
        _DNI.SexoCaraB = sSexo.Trim
        b = True

        Return b
    End Function
    Public Function NumeroLineasIcao_NIE(ByVal pArrOCR() As String) As Integer
        Dim nTotal As Integer = 0
        Dim sTexto As String = ""

        ' Counts lines containing "<" or "IXESP" from the bottom up and stops at 4, so the result
        ' ranges from 0 to 4. The matching lines need not be adjacent.
        For i As Integer = pArrOCR.GetUpperBound(0) To 0 Step -1
            sTexto = pArrOCR(i)
            If sTexto.IndexOf("<") >= 0 OrElse sTexto.IndexOf("IXESP") >= 0 Then
                nTotal += 1
            End If

            If nTotal >= 4 Then Exit For
        Next

        Return nTotal
    End Function


End Class
