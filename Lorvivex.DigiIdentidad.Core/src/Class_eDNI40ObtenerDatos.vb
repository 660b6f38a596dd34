''' <summary>
''' Clase de lectura de eDNI tipo B de la duodécima generación (eDNI 4.0).
''' </summary>
''' <remarks></remarks>
Friend Class Class_eDNI40ObtenerDatos
    ''' <summary>
    ''' Every reader in the class writes its results into this one shared document object instead of
    ''' returning them. Values from an earlier call stay in place until a later call overwrites
    ''' them, which is why several fallbacks first test whether a field is still empty.
    ''' </summary>
    Private WithEvents _DNI As ntnDocumentoIdentidad
    ''' <summary>
    ''' Si se activa no se lee el domicilio
    ''' </summary>
    ''' <remarks></remarks>
    Public Property NoleerDomicilio As Boolean = False

    ''' <summary>
    ''' The argument is typed Object but goes through CType, so anything that cannot be converted to
    ''' ntnDocumentoIdentidad raises InvalidCastException here, before any reading starts.
    ''' </summary>
    Public Sub New(ByVal DNI As Object)
        _DNI = CType(DNI, ntnDocumentoIdentidad)
    End Sub

    ''' <summary>
    ''' Reads the front-side lines from top to bottom and fills the surnames, given name, sex,
    ''' nationality, birth date, issue and expiry dates and support number into _DNI. Each line is
    ''' offered to the extractors in a fixed order, and the first one that accepts it keeps it.
    ''' LeidoFechas acts as the per-line "already used" flag and is cleared at the end of each pass.
    ''' The result is ErrorOCR for a short array, General with the exception text on any exception,
    ''' and Correcto otherwise.
    ''' </summary>
    Public Function ObtenerDatos_eDniA40(ByVal arrOCRLimp() As String) As Resultado
        Dim oResultado As New Resultado
        Dim scadena As String = ""
        Dim strOCR As String
        oResultado.Codigo = EResultado.Correcto

        Dim LeidoFechas As Boolean = False
        Dim LeidoFechasNacimeinto As Boolean = False
        Dim LeidoSexoNacionalidad As Boolean = False
        Dim LeidoPrimerApellido As Boolean = False
        Dim LeidoSegundoApellido As Boolean = False
        Dim LeidoNombre As Boolean = False
        Dim nLinea As Integer = 0
        Dim col As New Collection
        Try
            nLinea = 0
            ' With seven or more lines the first one is dropped before parsing when it is noise.
            ' The size check below runs on the resulting array, so seven lines still pass.
            If arrOCRLimp.GetUpperBound(0) >= 6 Then
                arrOCRLimp = LimpiarArrayOCR_eDNICaraADatosGrande(arrOCRLimp)
            End If

            ' An upper bound below 4 means fewer than five lines. Such an array is rejected as
            ' ErrorOCR before anything is written to _DNI.
            If arrOCRLimp.GetUpperBound(0) < 4 Then
                oResultado.Codigo = EResultado.ErrorOCR
                Return oResultado
            End If
            For nLinea = 0 To arrOCRLimp.GetUpperBound(0)
                ' Only the outer blanks are trimmed here. Inner spacing is kept because the sex
                ' and date parsers split the line on it.
                strOCR = Trim(arrOCRLimp(nLinea))

                ' Index 0 is always taken as the first surname, whatever it contains. Setting
                ' LeidoFechas stops every later block from seeing the same line in this pass.
                If Not LeidoPrimerApellido Then
                    _DNI.NombreApellidoPrimeroBis = ArreglarInicioNombres(strOCR)
                    LeidoPrimerApellido = True
                    LeidoFechas = True
                End If
                ' The second surname can only come from index 1. If that line contains " ESP " it
                ' is left for the sex and nationality block further down in the same pass.
                If Not LeidoFechas And Not LeidoSegundoApellido Then
                    If nLinea < 2 Then
                        If Not EsLineaSexo_eDNI40(strOCR) Then
                            LeidoSegundoApellido = True
                            _DNI.NombreApellidoSegundoBis = ArreglarInicioNombres(strOCR)
                            LeidoFechas = True
                        End If
                    End If
                End If
                ' The given name is effectively taken from index 2. At index 1 the second-surname
                ' block above runs first on the same line and has already claimed it, unless the
                ' line carried " ESP ", which this block also refuses.
                If Not LeidoFechas And Not LeidoNombre Then
                    If nLinea < 3 Then
                        If Not EsLineaSexo_eDNI40(strOCR) Then
                            LeidoNombre = True
                            _DNI.NombrePropioBis = ArreglarInicioNombres(strOCR)
                            LeidoFechas = True
                        End If
                    End If
                End If


                ' Each unclaimed line is tried for sex, nationality and birth date until one
                ' succeeds. A line that fails here still reaches the issue/expiry block below in
                ' the same pass.
                If Not LeidoFechas And Not LeidoSexoNacionalidad Then
                    If (AsignarSexoNacionalidadFechaNacimieto_CaraA(strOCR)) Then
                        LeidoSexoNacionalidad = True
                        LeidoFechas = True
                    End If
                End If

                ' LeidoFechasNacimeinto is set by the issue/expiry parser, not by the birth-date
                ' one. Once it is set, every later unclaimed line is treated as the support
                ' number.
                If Not LeidoFechas And Not LeidoFechasNacimeinto Then
                    If AsignarFechaExpFechaCad(strOCR) Then
                        LeidoFechasNacimeinto = True
                        LeidoFechas = True
                    End If
                End If

                ' The support number is overwritten by each qualifying line, so the last unclaimed
                ' line after the date line wins. The final array line is also used when no date
                ' line was recognised. Example: with six lines and the dates on index 4, index 5
                ' becomes NumeroSoporteCaraA.
                If Not LeidoFechas Then
                    If LeidoFechasNacimeinto OrElse nLinea = arrOCRLimp.GetUpperBound(0) Then
                        _DNI.NumeroSoporteCaraA = strOCR
                    End If
                End If
                LeidoFechas = False


            Next
        Catch ex As Exception
            ' Fields already written to _DNI before the exception stay as they are. Only the
            ' status and message report the failure.
            oResultado.Codigo = EResultado.General
            oResultado.Texto = ex.Message
        End Try
        Return oResultado
    End Function

    ''' <summary>
    ''' Maps the tokens of one line to sex, country code and birth date according to the token
    ''' count, then validates the date through AsignarFechaNac_eDniCaraA, whose result becomes the
    ''' return value. Example with three tokens "F", "ESP", D: the one-character first token makes F
    ''' the sex and ESP the country, and D is the date. With "ESP", D1, D2 the date is D1 and D2
    ''' joined.
    ''' </summary>
    Private Function AsignarSexoNacionalidadFechaNacimieto_CaraA(ByVal strcad As String) As Boolean
        Dim resultado As Boolean = False
        Dim scadFechaNac As String = ""
        Dim strcadOriginal As String = strcad
        strcad = strcad.Trim

        ' The layout is chosen by token count, so the string goes through ArreglarDoblesEspacios
        ' before Split. The tokens go through LimpiarLineasNulasArray before they are counted.
        strcad = ArreglarDoblesEspacios(strcad)
        Dim separator As Char = CType(System.String.Empty, Char)
        Dim arrStr() As String = strcad.Split(New Char() {" "c})

        arrStr = LimpiarLineasNulasArray(arrStr)

        If arrStr.Length = 3 Then
            If arrStr(0).Trim.Length = 1 Then
                'La primera cadena son el sexo
                _DNI.SexoCaraB = arrStr(0).Trim
                _DNI.CodigoPaisCaraA = arrStr(1).Trim
                scadFechaNac = arrStr(2).Trim
            Else
                _DNI.CodigoPaisCaraA = arrStr(0).Trim
                scadFechaNac = arrStr(1).Trim + arrStr(2).Trim
            End If
            resultado = AsignarFechaNac_eDniCaraA(scadFechaNac)
        ElseIf arrStr.Length = 2 Then
            If arrStr(0).Trim.Length = 1 Then
                _DNI.SexoCaraB = arrStr(0).Trim
            Else
                _DNI.CodigoPaisCaraA = arrStr(0).Trim
            End If
            scadFechaNac = arrStr(1).Trim
            resultado = AsignarFechaNac_eDniCaraA(scadFechaNac)
        ElseIf arrStr.Length > 3 Then
            If arrStr(0).Trim.Length >= 2 Then
                _DNI.SexoCaraB = arrStr(1).Trim
                _DNI.CodigoPaisCaraA = arrStr(2).Trim
                scadFechaNac = arrStr(3).Trim
            ElseIf arrStr(0).Trim.Length = 1 AndAlso arrStr(1).Trim.Length = 1 Then
                _DNI.SexoCaraB = arrStr(1).Trim
                _DNI.CodigoPaisCaraA = arrStr(2).Trim
                scadFechaNac = arrStr(3).Trim
            Else
                Dim lastIndice As Integer = arrStr.GetUpperBound(0)
                _DNI.SexoCaraB = arrStr(lastIndice - 2).Trim
                _DNI.CodigoPaisCaraA = arrStr(lastIndice - 1).Trim
                scadFechaNac = arrStr(lastIndice).Trim

            End If
            resultado = AsignarFechaNac_eDniCaraA(scadFechaNac)
        Else
            resultado = False
        End If
        ' The characters Y, P, 5 and lower-case i read as the sex are all turned into F. This
        ' works on the stored value, so it also rewrites a sex left from an earlier line when this
        ' line set none.
        If Not String.IsNullOrEmpty(_DNI.SexoCaraB) Then _DNI.SexoCaraB = _DNI.SexoCaraB.Replace("Y", "F").Replace("P", "F").Replace("5", "F").Replace("i", "F")
        ' A line containing " ESP " is reported as handled even when its date failed. The caller
        ' then marks it as used and never passes it to the issue/expiry parser.
        If EsLineaSexo_eDNI40(strcadOriginal) Then
            resultado = True
        End If
        Return resultado
    End Function


#Region "ObtenerDatos - Entrada Array OCR"

    ''' <summary>
    ''' Indica si es una linea de sexo y nacionalidad del eDNI 4.0
    ''' </summary>
    ''' <param name="strcad"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EsLineaSexo_eDNI40(ByVal strcad As String) As Boolean
        ' The marker must have a space on both sides, so "ESP" at the very start or end of a line,
        ' or joined to other characters, does not count.
        Dim resultado As Boolean = False
        If strcad.IndexOf(" ESP ") > 0 Then
            resultado = True
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' Asigna la fecha de expedición y la fecha de caducidad de la línea.
    ''' </summary>
    ''' <param name="strcad"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '06/03/2026  16/03/2036
    Private Function AsignarFechaExpFechaCad(ByVal strcad As String) As Boolean
        ' Extracts the issue and expiry dates from a line of two eight-character groups. It
        ' returns True only when the text, once spaces are removed, reaches 16 characters.
        ' Example: "12345678 87654321" becomes "1234567887654321", which gives issue "12345678"
        ' and expiry "87654321" after ArreglarPosibleNumero.
        Dim resultado As Boolean = False
        strcad = strcad.Trim()

        Dim strOriginal As String = strcad
        strcad = ArreglarDoblesEspacios(strcad)
        '12 22 10  25 03 0 72
        If strOriginal.Length >= 4 AndAlso strOriginal.Substring(2, 2) = "  " AndAlso strcad.Replace(" ", "").Length > 16 Then
            If Not EsCadenaSoloNumeros(strOriginal.Substring(0, 2)) OrElse EsCadenaSoloNumeros(strcad) Then

                strcad = strcad.Substring(2, strcad.Length - 2).Trim
            End If
        End If

        If strcad.Length < 8 Then
            resultado = False
            Return resultado
        End If

        ' On this path each eight-character token can still be stored as a date, but resultado
        ' stays False. Removing spaces cannot bring a line under 16 characters up to 16, so the
        ' caller keeps offering later lines to this parser.
        If strcad.Length < 16 Then
            If strcad.Contains(" ") Then
                Dim arrInicio() As String = strcad.Split(" ", 2, StringSplitOptions.RemoveEmptyEntries)
                ' A first token starting with two letters is taken as text, not a date. The whole
                ' line is rejected before anything is written.
                If arrInicio(0).Length = 8 Then
                    If EsCadenaSoloLetras(Left(arrInicio(0), 2)) Then
                        resultado = False
                        Return resultado
                    End If
                    _DNI.FechaExpedicion = ArreglarPosibleNumero(arrInicio(0))
                End If
                ' The expiry is stored only when the first token is longer than two characters.
                ' Example: "AB 12345678" stores neither date.
                If arrInicio(1).Length = 8 AndAlso arrInicio(0).Length > 2 Then
                    _DNI.FechaCaducidad = ArreglarPosibleNumero(arrInicio(1))
                End If
            Else
                resultado = False
                Return resultado
            End If
        End If
        strcad = strcad.Replace(" ", "")

        ' With 16 or more characters, the first eight are the issue date and the next eight the
        ' expiry date. Anything beyond 16 is ignored.
        If strcad.Length >= 16 Then
            _DNI.FechaExpedicion = ArreglarPosibleNumero(Left(strcad, 8))
            _DNI.FechaCaducidad = ArreglarPosibleNumero(strcad.Substring(8, 8))
            resultado = True
        End If
        Return resultado
    End Function
    ''' <summary>
    ''' Obtiene el número de documento de la cara A
    ''' </summary>
    ''' <remarks></remarks>
    ''' <returns></returns>
    Friend Function ObtenerDatos_CaraA_Numero(ByVal arrOCRLimp() As String) As Resultado
        ' Looks for the document number from the bottom line upwards. The first line with nine or
        ' more non-space characters supplies its last nine and ends the scan. Example: "AB
        ' 12345678Z" becomes "AB12345678Z" and yields "12345678Z". The result is always Correcto,
        ' because exceptions are swallowed.
        Dim oResultado As New Resultado
        Dim scadena As String = ""
        Dim strOCR As String = ""
        oResultado.Codigo = EResultado.Correcto

        Dim LeidoNumeroDocumento As Boolean = False
        Dim nLinea As Integer = arrOCRLimp.GetUpperBound(0)
        Dim colLineasCadBuscaNumero As New Collection
        Try
            While nLinea >= 0
                strOCR = arrOCRLimp(nLinea).Replace(" ", "").Replace(vbLf, "").Trim

                If Not LeidoNumeroDocumento AndAlso strOCR.Length >= 9 Then
                    _DNI.NumerDocumentoCaraA = Right(strOCR, 9)

                    LeidoNumeroDocumento = True
                    Exit While
                Else

                    ' Shorter lines of more than two characters are queued from bottom to top for
                    ' the fallback below.
                    If Not LeidoNumeroDocumento AndAlso strOCR.Replace(" ", "").Length > 2 Then
                        colLineasCadBuscaNumero.Add(strOCR)
                    End If
                    LeidoNumeroDocumento = False
                End If
                nLinea = nLinea - 1
            End While
            ' The fallback runs only while the field is empty, and a value left by an earlier call
            ' on the same document object also counts as filled. Later entries overwrite earlier
            ' ones, so the highest qualifying line in the array wins.
            If String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then
                For Each sCad As String In colLineasCadBuscaNumero
                    strOCR = sCad
                    scadena = strOCR.Replace(" ", "")
                    If scadena.Length = 8 Or scadena.Length = 7 Then
                        _DNI.NumerDocumentoCaraA = scadena
                    ElseIf scadena.Length > 8 And scadena.Length < 11 Then
                        scadena = Right(scadena, 9)
                        _DNI.NumerDocumentoCaraA = scadena
                    End If
                Next

            End If
            If Not String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then
                _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoCaraA.Trim
            End If
        Catch ex As System.Exception
        End Try


        Return oResultado
    End Function

    ''' <summary>
    ''' LimpiarArrayOCR_eDNICaraADatosGrande
    ''' </summary>
    ''' <param name="arrOrig"></param>
    ''' <returns></returns>
    Private Function LimpiarArrayOCR_eDNICaraADatosGrande(ByVal arrOrig() As String) As String()
        Dim resultado() As String = Nothing
        Dim index As Integer = 0
        Dim str As String
        Dim indiceborra As Integer = -1
        ' Only the first line is inspected. It is dropped when it is all digits or equals the
        ' fixed literal compared here.
        str = Trim(arrOrig(0))

        If EsCadenaSoloNumeros(str) OrElse str = "MEYÚ" Then
            indiceborra = 0
        End If

        ' Copies every line except index 0 when that line is noise, keeping their order. The only
        ' caller passes seven or more lines, so the result has at least six entries and is never Nothing.
        For i As Integer = 0 To arrOrig.GetUpperBound(0)
            str = arrOrig(i)
            If i <> indiceborra Then
                ' ReDim Preserve grows the result by one slot per kept line, so its length always
                ' equals the number of lines copied.
                ReDim Preserve resultado(index)
                resultado(index) = str
                index = index + 1
            End If
        Next
        Return resultado


    End Function



#End Region
#Region "ObtenerDatos - Entrada Array ICAO-CR"

    ''' <summary>
    ''' Lectura de las líneas ICAO de la cara B
    ''' </summary> 
    ''' <remarks></remarks>
    ''' <returns></returns>
    Public Function ObtenerDatos_eDniB_ICAO(ByVal arrOCRLimp() As String) As Resultado
        ' Finds up to three MRZ lines by scanning upwards from the last array line. The lowest
        ' line with "<" after position 0 is parsed as the third MRZ line, the next one up as the
        ' second, and the next as the first. Lines without such a "<" are skipped, so stray text
        ' between MRZ lines does not stop the search. The result is always Correcto.
        Dim oResultado As New Resultado
        Dim scadena As String = ""
        oResultado.Codigo = EResultado.Correcto
        Dim NumeroLineasLeidas As Integer = 0
        Dim NumeroLinea As Integer = 0
        Try
            NumeroLinea = arrOCRLimp.GetUpperBound(0)
            Do While True
                If NumeroLinea < 0 Or NumeroLineasLeidas = 3 Then
                    Exit Do
                End If

                ' The blocks test the counter from 2 down to 0 so that a line matched by one block
                ' cannot also match the next. If 0 were tested first, a single line would be
                ' parsed as the third, second and first MRZ line in the same pass.
                If arrOCRLimp(NumeroLinea).IndexOf("<") > 0 And NumeroLineasLeidas = 2 Then
                    AsignarPrimeraLineaICAO_eDni(arrOCRLimp(NumeroLinea))
                    NumeroLineasLeidas = 3

                End If

                If arrOCRLimp(NumeroLinea).IndexOf("<") > 0 And NumeroLineasLeidas = 1 Then
                    AsignarSegundaLineaICaODniB(arrOCRLimp(NumeroLinea))
                    NumeroLineasLeidas = 2

                End If

                If arrOCRLimp(NumeroLinea).IndexOf("<") > 0 And NumeroLineasLeidas = 0 Then
                    AsignarTerceraLineaICaODniB(arrOCRLimp(NumeroLinea))
                    NumeroLineasLeidas = 1
                End If
                NumeroLinea = NumeroLinea - 1
            Loop
        Catch ex As Exception

        End Try

        Return oResultado
    End Function

    ''' <summary>
    ''' Tries three ways to find a valid eight-character birth date and stores the first one that
    ''' passes IsDate on DarFormatoFeccha's output. The first try is the first eight characters. For
    ''' all-numeric text, the second is the eight characters after the first token. For mixed text
    ''' of up to 14 characters, the third is the last eight.
    ''' </summary>
    Private Function AsignarFechaNac_eDniCaraA(ByVal strcad As String) As Boolean
        Dim resultado As Boolean = False
        Dim fecNac As String = String.Empty
        Dim strOriginal As String = strcad
        strcad = strcad.Replace(" ", "")
        If strcad.Length >= 8 Then
            fecNac = ArreglarPosibleNumero(strcad.Substring(0, 8))
            If IsDate(DarFormatoFeccha(fecNac, True)) Then
                _DNI.FechaNacimientoCaraA = fecNac
                resultado = True
            ElseIf IsNumeric(strcad) Then
                ' The first space in the original marks where the first token ends. The characters
                ' before it are identical in the space-free string, so the same index works there.
                ' Example: "12 34567890" becomes "1234567890", the index is 2, and "34567890" is
                ' tried.
                Dim Posicionfin As Integer = strOriginal.IndexOf(" ")
                If Posicionfin > 0 Then
                    If strcad.Length - Posicionfin >= 8 Then
                        fecNac = strcad.Substring(Posicionfin, 8)
                        If IsDate(DarFormatoFeccha(fecNac, True)) Then
                            _DNI.FechaNacimientoCaraA = fecNac
                            resultado = True
                        End If
                    End If
                End If
            Else
                ' For mixed text of up to 14 characters the date is taken from the end of the
                ' string. Its last four characters must also read as a number below 2050.
                If strcad.Length <= 14 Then
                    'Lo normal es que el substring sea (8,8) pero a veces la cadena del MRZ sale de un sitio a otro y me desplazo
                    fecNac = ArreglarPosibleNumero(strcad.Substring(strcad.Length - 8, 8))
                    If IsDate(DarFormatoFeccha(fecNac, True)) Then
                        If CDbl(Right(fecNac, 4)) < 2050 Then
                            _DNI.FechaNacimientoCaraA = fecNac

                            resultado = True
                        End If
                    End If

                End If
            End If
        End If
        Return resultado
    End Function


    ''' <summary>
    ''' Builds NombrePadres by turning OCR variants of the separator into " / ", then running the
    ''' accent, letter, syllable and trailing-number clean-ups. Inputs of three characters or fewer
    ''' are skipped. The method returns False in every case, and its callers ignore the value.
    ''' </summary>
    Private Function AsignarPadres_eDniB(ByVal STRCAD As String) As Boolean
        Dim resultado As Boolean = False
        Dim sCadPadres As String = ""

        If STRCAD.Length <= 3 Then
            Return resultado
        End If
        STRCAD = LimpiarTituloPadresSexoDniB(STRCAD)
        sCadPadres = STRCAD
        sCadPadres = sCadPadres.Replace(" 1 ", " / ")
        sCadPadres = sCadPadres.Replace(" ¡", " / ")
        If Not sCadPadres.Contains("/") Then
            sCadPadres = sCadPadres.Replace(" Í ", " / ")
            sCadPadres = sCadPadres.Replace(" Í", " /")
            If Not sCadPadres.Contains("/") Then
                sCadPadres = sCadPadres.Replace(" I ", " / ")

            End If
        End If
        _DNI.NombrePadres = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(sCadPadres))
        _DNI.NombrePadres = ArreglarSilabas(_DNI.NombrePadres)
        _DNI.NombrePadres = LimpiarNumeroFinalPadres_Dni30B(_DNI.NombrePadres)
        Return resultado

    End Function


    ''' <summary>
    ''' Sets Provincia from a line, trying these in order: the whole line without spaces as a
    ''' dictionary key, the dictionary's correction for it, a fixed two-word value, an all-letters
    ''' remainder, and finally the first run of letters salvaged character by character. Returns
    ''' True only when Provincia was assigned.
    ''' </summary>
    Private Function AsignarProvinciaDniB(ByVal STRCAD As String) As Boolean
        Dim resultado As Boolean = False
        Dim scad As String = ""
        Dim uiposEsp As Integer
        STRCAD = STRCAD.Replace("<", "")
        uiposEsp = STRCAD.LastIndexOf(" ")

        ' When the line has at least one space, all spaces are removed before the lookup, so "A B
        ' C" is looked up as "ABC".
        If uiposEsp >= 0 Then
            scad = STRCAD.Replace(" ", "")
            If Diccionarios.Provincias.ExisteClave(scad) Then
                _DNI.Provincia = scad
                resultado = True
                Return resultado
            Else
                Dim corr As String = Diccionarios.Provincias.ObtenerCorreccion(scad)
                If Not String.IsNullOrEmpty(corr) Then
                    _DNI.Provincia = corr
                    resultado = True
                    Return resultado
                End If
            End If
            ' Without a dictionary hit, the last word is dropped and the remainder is examined. A
            ' last space at index 1 means a one-letter first word, which is the only case where
            ' the fixed A CORUÑA value is set.
            scad = STRCAD.Substring(0, uiposEsp).Trim
            uiposEsp = scad.LastIndexOf(" ")
            If uiposEsp = 1 Then
                If scad.StartsWith("A CORUÑ") Then

                    _DNI.Provincia = "A CORUÑA"
                    resultado = True
                    Return resultado
                End If
            ElseIf uiposEsp >= 4 Then    'una combinación de letras y cadenas
                If Not EsCadenaSoloLetras(scad.Substring(uiposEsp, scad.Length - uiposEsp)) Then
                    scad = STRCAD.Substring(0, uiposEsp + 1).Trim
                End If
            End If
        Else
            scad = STRCAD.Trim

        End If
        ' When scad is not all letters, letters are collected from the full line. Leading
        ' non-letters are skipped until two characters are held, spaces are always kept, and the
        ' first other non-letter, or an "Ó" after two characters, ends the scan. Example: "3ABCDE
        ' 28" yields "ABCDE ", which is longer than two characters and is stored.
        If scad.Length > 2 Then
            If EsCadenaSoloLetras(scad) Then
                resultado = True
                _DNI.Provincia = ArreglarInicioLocyProvincia(scad)
            Else
                scad = ""
                For indexL As Integer = 0 To STRCAD.Length - 1
                    If Not Char.IsLetter(STRCAD, indexL) OrElse (scad.Length >= 2 AndAlso CStr(STRCAD(indexL)) = "Ó") Then
                        If STRCAD.Substring(indexL, 1) = " " Then
                        ElseIf scad.Length < 2 Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                    scad = scad + CStr(STRCAD(indexL))
                Next

                If scad.Length > 2 Then
                    resultado = True
                    _DNI.Provincia = ArreglarInicioLocyProvincia(ArreglarPosibleLetras(scad))
                End If
            End If
        End If
        Return resultado

    End Function

#Region "Datos Identificación del documento"
    ''' <summary>
    ''' Parses the second MRZ line, holding birth date, check digits, sex, expiry and nationality.
    ''' The index of the first "&lt;" after spaces are removed decides which fixed layout applies.
    ''' Returns True only for layouts that read every field up to the final check digit. Substrings
    ''' past the end of a short line throw and are left to the caller's Try block.
    ''' </summary>
    Private Function AsignarSegundaLineaICaODniB(ByVal STRCAD As String) As Boolean
        Dim resultado As Boolean = False
        ' glProcesarMRZ is shared state. Once it holds a 30-character line, only another
        ' 30-character line can replace it, so a shorter later read never overwrites a
        ' 30-character one.
        If Not String.IsNullOrEmpty(glProcesarMRZ.SegundaLineaMRZ) AndAlso glProcesarMRZ.SegundaLineaMRZ.Length = 30 Then
            If STRCAD.Length = 30 Then
                glProcesarMRZ.SegundaLineaMRZ = STRCAD
            End If
        Else
            glProcesarMRZ.SegundaLineaMRZ = STRCAD
        End If

        Dim uiposEsp As Integer
        ' A leading "1 " with "<" at index 19 loses its first character before spaces are removed,
        ' which moves "<" earlier in the compacted string.
        If STRCAD.StartsWith("1 ") Then
            uiposEsp = STRCAD.IndexOf("<")
            If uiposEsp = 19 Then
                STRCAD = STRCAD.Substring(1, STRCAD.Length - 1)
            End If
        End If
        STRCAD = STRCAD.Replace(" ", "")
        uiposEsp = STRCAD.IndexOf("<")
        ' With "<" at index 20, each "IVI" is replaced by "M" and the position is recomputed. This
        ' moves "<" back two places for each replacement before it.
        If uiposEsp = 20 Then
            STRCAD = STRCAD.Replace("IVI", "M")
            uiposEsp = STRCAD.IndexOf("<")
        End If
        If uiposEsp = -1 Then
            Return resultado

        End If

        Select Case uiposEsp
            ' Index 18 is the standard TD1 layout: six birth digits, a check digit, the sex, six
            ' expiry digits, a check digit, a three-letter nationality, then fillers, with the
            ' final check digit last. Example: "9001011M3001015ESP<<<<<<<<<<<0" gives birth
            ' "900101", check "1", sex "M", expiry "300101", check "5", country "ESP" and final
            ' "0".
            Case Is = 18
                ' El número de tres letras para los países puede solaparse sobre el sexo
                'Las fechas de nacimiento y caducidad no pueden acabar en letra.
                _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                resultado = True

            ' A "<" before index 18 means characters were lost. The position of "ESP" then decides
            ' how many leading fields are still read, from the full set down to the birth date
            ' alone.
            Case Is < 18
                Dim uiposPais As Integer = STRCAD.IndexOf("ESP")
                If uiposPais > 0 Then
                    _DNI.CodigoPaisOCRB = "ESP"
                End If

                If uiposPais >= 15 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                    _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                ElseIf uiposPais = 14 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))

                    If Not IsNumeric(_DNI.digitoControl2FecNacOCRB) Then    'En este caso el dígito de control no exite
                        _DNI.SexoOCRB = _DNI.digitoControl2FecNacOCRB
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(13, 1))
                    Else
                        _DNI.SexoOCRB = ArreglarPosibleLetras(STRCAD.Substring(7, 1))
                        If IsNumeric(_DNI.SexoOCRB) Then
                            _DNI.SexoOCRB = "M"
                        End If

                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                    End If

                ElseIf uiposPais >= 8 Then ' Aquí hemos leido 2 letras delante de Epaña a veces la A, antes de la O Vale 0
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    If Not IsNumeric(_DNI.digitoControl2FecNacOCRB) Then
                        _DNI.SexoOCRB = _DNI.digitoControl2FecNacOCRB
                    Else
                        _DNI.SexoOCRB = ArreglarPosibleLetras(STRCAD.Substring(7, 1))
                        If IsNumeric(_DNI.SexoOCRB) Then
                            _DNI.SexoOCRB = "M"
                        End If
                    End If


                ElseIf uiposPais >= 6 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                ElseIf uiposPais = -1 AndAlso uiposEsp = 17 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                    If STRCAD.Substring(14, 1) = "E" Then
                        _DNI.CodigoPaisOCRB = ArreglarPosibleLetras(STRCAD.Substring(14, 3))
                    Else
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                    End If
                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                    resultado = True
                End If
            ' This case covers indices 19 and 20, and larger values match no case and return
            ' False. At 20 the birth field takes seven characters, the sex is fixed to M, and
            ' positions 8–9 are skipped.
            Case Is <= 20
                If uiposEsp = 20 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                    _DNI.SexoOCRB = "M"
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(10, 6))
                    _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(16, 1))
                    _DNI.CodigoPaisOCRB = STRCAD.Substring(17, 3)
                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                    resultado = True
                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                ElseIf uiposEsp = 19 Then
                    ' At 19: digits at 7–8 fix the sex to M and skip position 8. A letter at 8
                    ' gives seven birth characters with the sex at 8. A letter at 7 keeps the
                    ' standard positions.
                    If IsNumeric(STRCAD.Substring(7, 2)) Then
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = "M"
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        resultado = True
                    ElseIf Char.IsLetter(STRCAD(8)) Then
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                        _DNI.SexoOCRB = CStr(STRCAD(8))
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        resultado = True
                    ElseIf Char.IsLetter(STRCAD(7)) Then
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = CStr(STRCAD(7))
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        resultado = True
                    End If

                End If
        End Select

        Return resultado
    End Function
#End Region

    ''' <summary>
    ''' Splits the third MRZ line into first surname, second surname and given name. Text after the
    ''' first "&lt;&lt;" is the given name, and the text before it is split on single "&lt;".
    ''' Returns True for two surname parts, for more than three, and, when there is no "&lt;&lt;",
    ''' once a second surname has been found.
    ''' </summary>
    Private Function AsignarTerceraLineaICaODniB(ByVal STRCAD As String) As Boolean
        Dim resultado As Boolean = False
        Dim sCadNombres As String = ""
        If String.IsNullOrEmpty(STRCAD) Then
            Return resultado
        End If
        If Not String.IsNullOrEmpty(glProcesarMRZ.TereceraLineaMRZ) AndAlso glProcesarMRZ.TereceraLineaMRZ.Length = 30 Then
            If STRCAD.Length = 30 Then
                glProcesarMRZ.TereceraLineaMRZ = STRCAD
            End If
        Else
            glProcesarMRZ.TereceraLineaMRZ = STRCAD
        End If
        'Los dos últimos que son los 789 se ponen al final de la cadena de caracteres de nombre y apellidos y el primero va mezclado con el primer nombre?
        Dim uiposEsp As Integer
        uiposEsp = STRCAD.IndexOf("<")
        If uiposEsp = -1 Then
            Return resultado
        End If

        ' A line longer than 30 non-space characters whose second character is a space loses its
        ' first and last characters before the spaces are stripped.
        If (STRCAD.Replace(" ", "").Length > 30) AndAlso STRCAD.Substring(1, 1) = " " Then
            STRCAD = STRCAD.Substring(1, STRCAD.Length - 2).Trim
        End If
        STRCAD = STRCAD.Replace(" ", "")
        If STRCAD.EndsWith("<") Then
            _DNI.EstaNombreCompletoMRZ = True
        Else
            _DNI.EstaNombreCompletoMRZ = False
        End If


        uiposEsp = STRCAD.IndexOf("<<")

        If uiposEsp >= 0 Then
            sCadNombres = STRCAD.Substring(uiposEsp, STRCAD.Length - uiposEsp)
            sCadNombres = sCadNombres.Replace("<", " ").Trim
            _DNI.NombrePropioCaraOCRB = sCadNombres
            Dim arrNombres() As String = STRCAD.Substring(0, uiposEsp).Split(CChar("<"))

            ' Surname parts are assigned by count. Two parts are the first and second surname.
            ' With three, a middle token that EsArticulo accepts joins the second surname;
            ' otherwise it joins the first, and NombreApellidoPrimeroConfianza becomes 22 unless
            ' the first token is accepted. Example: X<Y<Z with Y and X rejected gives first "X Y",
            ' second "Z" and confidence 22.
            Select Case arrNombres.Length
                Case Is = 2
                    _DNI.NombreApellidoPrimeroOCRB = arrNombres(0)
                    _DNI.NombreApellidoSegundoOCRB = arrNombres(1)
                    resultado = True
                Case Is = 3
                    _DNI.NombreApellidoSegundoOCRB = arrNombres(2)
                    _DNI.NombreApellidoPrimeroOCRB = arrNombres(0)
                    If EsArticulo(arrNombres(1)) Then
                        _DNI.NombreApellidoSegundoOCRB = arrNombres(1) + " " + arrNombres(2)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = arrNombres(0) + " " + arrNombres(1)
                        If Not EsArticulo(arrNombres(0)) Then
                            _DNI.NombreApellidoPrimeroConfianza = 22
                        End If
                    End If
                Case Is < 2
                    _DNI.NombreApellidoPrimeroOCRB = arrNombres(0)
                ' With four or more parts, the last is the second surname and the first is the
                ' first surname. The middle tokens all go to the second surname when token 1 is
                ' rejected and token 2 accepted; otherwise they all go to the first. Example:
                ' A<B<C<D with only C accepted gives first "A", second "B C D".
                Case Is > 3
                    _DNI.NombreApellidoSegundoOCRB = arrNombres(arrNombres.GetUpperBound(0))
                    _DNI.NombreApellidoPrimeroOCRB = arrNombres(0)

                    If (Not EsArticulo(arrNombres(1)) AndAlso EsArticulo(arrNombres(2))) Then
                        For i As Integer = arrNombres.GetUpperBound(0) - 1 To 1 Step -1
                            _DNI.NombreApellidoSegundoOCRB = arrNombres(i) + " " + _DNI.NombreApellidoSegundoOCRB
                        Next
                    Else
                        For i As Integer = 1 To arrNombres.GetUpperBound(0) - 1
                            _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB + " " + arrNombres(i)
                        Next
                    End If
                    resultado = True
            End Select

        Else

            ' Without "<<" no given name is set here, so NombrePropioCaraOCRB keeps its earlier
            ' value. Tokens of up to three characters keep extending the first surname; the first
            ' longer token also joins it and closes it. The next token opens the second surname,
            ' and any later ones extend it. Example: token lengths 4, 2, 5, 4, 3 give tokens 0–2
            ' to the first surname and 3–4 to the second.
            Dim arrNombres() As String = STRCAD.Split(CChar("<"))

            _DNI.NombreApellidoPrimeroOCRB = arrNombres(0)
            Dim indextercero As Integer = 0
            For i As Integer = 1 To arrNombres.GetUpperBound(0)
                If indextercero = 0 Then
                    If arrNombres(i).Length <= 3 Then
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB + " " + arrNombres(i)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB + " " + arrNombres(i)
                        indextercero = 1
                    End If
                ElseIf indextercero = 1 Then

                    _DNI.NombreApellidoSegundoOCRB = arrNombres(i)
                    resultado = True
                    indextercero = 2
                Else
                    _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoSegundoOCRB + " " + arrNombres(i)
                End If
            Next

        End If
        ' When the first surname ends in a word of up to three characters that EsArticulo accepts,
        ' that word moves to the front of the second surname. If the word before it is also
        ' accepted and there are at least three words, that one moves as well.
        If Not String.IsNullOrEmpty(_DNI.NombreApellidoSegundoOCRB) And Not String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroOCRB) Then
            uiposEsp = _DNI.NombreApellidoPrimeroOCRB.LastIndexOf(" ")
            If uiposEsp > 0 AndAlso (_DNI.NombreApellidoPrimeroOCRB.Length - uiposEsp) <= 4 Then
                Dim arrApellido() As String = _DNI.NombreApellidoPrimeroOCRB.Split(CChar(" "))

                If EsArticulo(arrApellido(arrApellido.GetUpperBound(0))) Then
                    _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(uiposEsp, _DNI.NombreApellidoPrimeroOCRB.Length - uiposEsp).Trim + " " + _DNI.NombreApellidoSegundoOCRB
                    _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, uiposEsp).Trim
                    If arrApellido.Length >= 3 AndAlso EsArticulo(arrApellido(arrApellido.GetUpperBound(0) - 1)) Then
                        ' Caso poco probable: dos artículos seguidos al final del primer apellido
                        _DNI.NombreApellidoSegundoOCRB = arrApellido(arrApellido.GetUpperBound(0) - 1) + " " + _DNI.NombreApellidoSegundoOCRB
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, _DNI.NombreApellidoPrimeroOCRB.Length - arrApellido(arrApellido.GetUpperBound(0) - 1).Length)
                    End If
                End If
            End If

        End If
        _DNI.NombrePropioCaraOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombrePropioCaraOCRB)
        _DNI.NombreApellidoPrimeroOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoPrimeroOCRB)
        _DNI.NombreApellidoSegundoOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoSegundoOCRB)
        Return resultado

    End Function

    ''' <summary>
    ''' Asigna la cadena de texto del Domicilio, sólo para uso manual, el texto no está normalizado
    ''' </summary>
    ''' <param name="scad"></param>
    ''' <remarks></remarks>
    Public Sub AsignarDomicio(ByVal scad As String)
        ' Applies the accent fix, the syllable fix with trimming, and the street-code fix, in that
        ' order. It does not check NoleerDomicilio, so the readers test the flag before calling
        ' it.
        Dim cad As String = scad
        _DNI.Domicilio = QuitarAcentosLeidosOCR(scad)
        _DNI.Domicilio = ArreglarSilabas(_DNI.Domicilio).Trim
        _DNI.Domicilio = ArreglarCodigoVias(_DNI.Domicilio)
    End Sub

    ''' <summary>
    ''' Reads the document number and its check character from the last ten characters left after
    ''' "&lt;" is removed, and the support number from a nine-character window near the start.
    ''' Returns True only when the first step ran, which needs more than ten characters once "&lt;"
    ''' and spaces are removed.
    ''' </summary>
    Private Function AsignarPrimeraLineaICAO_eDni(ByVal STRCAD As String) As Boolean
        Dim resultado As Boolean = False
        Dim scad As String = ""
        Dim nPosPpio As Integer = 5
        If String.IsNullOrEmpty(STRCAD) Then
            Return resultado
        End If
        If Not String.IsNullOrEmpty(glProcesarMRZ.PrimeraLineaMRZ) AndAlso glProcesarMRZ.PrimeraLineaMRZ.Length = 30 Then
            If STRCAD.Length = 30 Then
                glProcesarMRZ.PrimeraLineaMRZ = STRCAD
            End If
        Else
            glProcesarMRZ.PrimeraLineaMRZ = STRCAD
        End If

        STRCAD = STRCAD.Replace(" ", "")


        ' a veces leo los dos números en uno sólo ID
        scad = STRCAD
        scad = scad.Replace("<", "")

        ''Este código sólo he tenido en cuenta en el eDNI
        If scad.Length > 10 Then
            'asigno una cadena con lo que puedo pensar es el documento
            scad = Right(scad, 10)
            ' Of the last ten characters, the first is stored as the check digit, the next eight
            ' go through ArreglarPosibleNumero and the last through ArreglarPosibleLetras.
            ' Example: the tail "112345678Z" gives check "1" and number "12345678Z".
            _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(Left(scad, 1))
            _DNI.NumerDocumentoOCRB = ArreglarPosibleNumero(scad.Substring(1, 8)) + ArreglarPosibleLetras(scad.Substring(9, 1))
            resultado = True
        End If
        ' The window starts at 5 for a line of 30 characters, and for a longer line that starts
        ' with "I". A longer line not starting with "I" first loses one leading character. A
        ' shorter line starts at the first "A" for eDNI or "B" for eDNI30, falling back to 4 when
        ' that letter is absent or beyond index 7. Other document types keep 5.
        If STRCAD.Length > 15 Then
            If STRCAD.Length > 30 Then
                ' Nos han leido un carácter más. Sucede bastante frecuentemente. Suele ser la primera I al principio de todo.
                If Not STRCAD.StartsWith("I") Then
                    STRCAD = STRCAD.Substring(1, STRCAD.Length - 1)
                End If
            ElseIf STRCAD.Length < 30 Then
                ' Nos han leido menos de 30 caracteres
                If _DNI.TipoDeDocumento = ntnTipoDocumento.eDNI Then
                    nPosPpio = STRCAD.IndexOf("A")
                ElseIf _DNI.TipoDeDocumento = ntnTipoDocumento.eDNI30 Then
                    nPosPpio = STRCAD.IndexOf("B")
                End If
                If nPosPpio > 7 OrElse nPosPpio = -1 Then
                    nPosPpio = 4
                End If

            End If
            ' Nine characters from the window start are the support number, and the next character
            ' is its check digit. A line too short for the window plus ten characters throws to
            ' the caller.
            _DNI.NumeroSoporte = STRCAD.Substring(nPosPpio, 9)
            ' El siguiente es el control del número de soporte
            _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(STRCAD.Substring(nPosPpio + 9, 1))
            ' A "<" inside the window is repaired in one of two ways. "I<" becomes "IK", and any
            ' other "<" is removed; in both cases the character at fixed index 13 is appended.
            ' "1K" and the "AIKH1" prefix are rewritten as literals.
            If _DNI.NumeroSoporte.Contains("I<") Then
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("I<", "IK") + STRCAD.Substring(13, 1)
            ElseIf _DNI.NumeroSoporte.Contains("<") Then
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("<", "") + STRCAD.Substring(13, 1)
            ElseIf _DNI.NumeroSoporte.Contains("1K") Then
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("1K", "IK")
            ElseIf _DNI.NumeroSoporte.StartsWith("AIKH1") Then
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("AIKH1", "AIK10")

            End If
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' Reads an expiry date from the last eight space-free characters and takes the support number
    ''' from what comes before it. That is the nine characters just before the date when the text is
    ''' longer than 16, and everything before the date otherwise. Example: "ABC123456 12345678"
    ''' becomes 17 characters, and the support number is "ABC123456" if the date is valid.
    ''' </summary>
    Private Function AsignarFechaCad_eDniCaraA30(ByVal strcad As String) As Boolean
        Dim resultado As Boolean = False
        Dim strcad16dig As String = ""
        Dim strOriginal As String = strcad
        strcad = strcad.Replace(" ", "")
        If strcad.Length < 8 OrElse EsCadenaCorrectaSoloLetras(strcad) Then
            Return resultado
        End If

        strcad16dig = ArreglarPosibleNumero(strcad.Substring(strcad.Length - 8, 8))
        If IsDate(DarFormatoFeccha(strcad16dig, True)) Then
            _DNI.FechaCaducidad = strcad16dig
            Select Case strcad.Length
                Case Is > 16
                    _DNI.NumeroSoporteCaraA = strcad.Substring(strcad.Length - 8 - 9, 9)
                Case Is <= 16
                    _DNI.NumeroSoporteCaraA = strcad.Substring(0, strcad.Length - 8)
            End Select
            resultado = True
        Else
            ' When the date fails, a support number is searched for only while none is stored yet.
            ' Text starting with "DNI" or "DN1" is rejected outright.
            If strcad.Length >= 9 AndAlso String.IsNullOrEmpty(_DNI.NumeroSoporteCaraA) Then
                If strcad.Substring(0, 3) = "DNI" OrElse strcad.Substring(0, 3) = "DN1" Then
                    'No leo el número de control
                    Return False
                End If

                Dim uiposEspOrig As Integer = strOriginal.IndexOf(" ")
                Dim uiposEsp As Integer = uiposEspOrig
                ' A first space at index 9 means a nine-character first token, which is stored
                ' when EsCadenaNumeroSoportePorFormato approves it.
                If uiposEsp = 9 Then
                    strcad = strOriginal.Substring(0, 9)
                    If EsCadenaNumeroSoportePorFormato(strcad) Then
                        _DNI.NumeroSoporteCaraA = strcad
                        resultado = True
                    End If
                ElseIf uiposEsp < 9 Then
                    Dim unNumero As Integer
                    uiposEsp = strOriginal.IndexOf(" ", uiposEsp + 1)
                    If uiposEsp > 0 Then
                        Dim arrCadena() As String = strOriginal.Split(CChar(" "))
                        For i As Integer = 0 To arrCadena.GetUpperBound(0)
                            If EsCadenaNumeroSoportePorFormatoeDNI30(arrCadena(i)) Then

                                _DNI.NumeroSoporteCaraA = arrCadena(i)
                                resultado = True
                                Exit For
                            End If
                        Next
                        If Not resultado Then
                            For i As Integer = 0 To arrCadena.GetUpperBound(0)

                                If arrCadena(i).Trim.Length = 9 Then
                                    If EsCadenaNumeroSoportePorFormatoeDNI30(arrCadena(i)) Then
                                        _DNI.NumeroSoporteCaraA = arrCadena(i)
                                    End If
                                    resultado = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If


        Return resultado

    End Function


    ''' <summary>
    ''' Asigna Localidad de Domicilio
    ''' </summary>
    ''' <param name="strcad"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AsignarLocalidad(ByVal strcad As String) As Boolean
        _DNI.Localidad = CorregirCadenasLocalidadLugaNac(strcad)

        Return True
    End Function

    ''' <summary>
    ''' Asigna Localidad de nacimiento o la unión de Localidad y Provincia de Domicilio
    ''' </summary>
    ''' <param name="strcad"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AsignarLugarNacimiento(ByVal strcad As String) As Boolean
        ' An all-digit line is rejected and leaves LugarNacimiento unchanged, so it may still hold
        ' a value set earlier.
        Dim resultado As Boolean = False
        If EsCadenaSoloNumeros(strcad) Then
            Return resultado
        End If
        _DNI.LugarNacimiento = CorregirCadenasLocalidadLugaNac(strcad)
        resultado = True
        Return resultado
    End Function

    Private Function CorregirCadenasLocalidadLugaNac(ByVal strcad As String) As String
        Dim resultado As String = strcad
        resultado = ArreglarPosibleLetras(ArreglarInicioNombres(strcad))
        ' "I IA " is tested before "I " because the shorter prefix also matches it and would
        ' remove only two characters.
        If resultado.StartsWith("I IA ") Then
            resultado = resultado.Substring(5, resultado.Length - 5).Trim
        ElseIf resultado.StartsWith("I ") Then
            resultado = resultado.Substring(2, resultado.Length - 2)
        ElseIf resultado.StartsWith("IA" & vbCr) Then
            resultado = resultado.Substring(3, resultado.Length - 3).Trim
        End If
        resultado = QuitarAcentosLeidosOCR(resultado)
        resultado = ArreglarSilabas(resultado)
        If EsDomiclioPadresLeidoConEspacios(resultado) Then
            resultado = ArreglarEspaciosIntercalados(resultado)
        End If

        ' " UV" is removed before " V", and both can apply in turn. Example: "ABC V UV" becomes
        ' "ABC V" and then "ABC".
        If resultado.EndsWith(" UV") Then
            resultado = resultado.Substring(0, resultado.Length - 3).Trim
        End If
        If resultado.EndsWith(" V") Then
            resultado = resultado.Substring(0, resultado.Length - 2).Trim
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' Counts, from the bottom up, lines that contain "&lt;" anywhere, index 0 included, or
    ''' "IDESP", and stops at four. The lines need not be adjacent, and the result ranges from 0 to
    ''' 4.
    ''' </summary>
    Public Function NumeroLineasIcao_DNI(ByVal pArrOCR() As String) As Integer
        Dim numLineas As Integer = 0
        Dim cadena As String = ""

        For i As Integer = pArrOCR.GetUpperBound(0) To 0 Step -1
            cadena = pArrOCR(i)
            If cadena.IndexOf("<") >= 0 OrElse cadena.IndexOf("IDESP") >= 0 Then
                numLineas += 1
            End If
            If numLineas >= 4 Then
                Exit For
            End If
        Next

        Return numLineas
    End Function
    ''' <summary>
    ''' Lectura de la cara B con las líneas ICAO al principio del array
    ''' </summary> 
    ''' <remarks></remarks>
    ''' <returns></returns>
    Public Function ObtenerDatos_eDni30B_Leidoalreves(ByVal arrOCRLimp() As String) As Resultado
        ' Reads a back side whose OCR order starts with the three MRZ lines at indices 0–2,
        ' followed from index 3 by address, locality, province, birthplace, birth province and
        ' parents. numLinea starts at 3 and grows by one whenever an extra locality or birthplace
        ' line is absorbed, which shifts every later index. Exceptions are swallowed, so a short
        ' array keeps the fields read before the failing index.
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Dim NumeroCamposABlanco As Integer = 0
        Dim col As New Collection
        Try
            Dim numLineasTotal As Integer = arrOCRLimp.GetUpperBound(0)
            Dim numLinea As Integer = 0
            If Not AsignarPrimeraLineaICAO_eDni(arrOCRLimp(0)) Then
                NumeroCamposABlanco += 1
            End If
            If Not AsignarSegundaLineaICaODniB(arrOCRLimp(1)) Then
                NumeroCamposABlanco += 1
            End If
            If Not AsignarTerceraLineaICaODniB(arrOCRLimp(2)) Then
                NumeroCamposABlanco += 1
            End If
            numLinea = 3
            If Not NoleerDomicilio Then
                AsignarDomicio(arrOCRLimp(numLinea))
            End If
            AsignarLocalidad(arrOCRLimp(numLinea + 1))
            If _DNI.Localidad = "" Then
                NumeroCamposABlanco += 1
                ' With an upper bound of 10, or of 9 when the next line is not a province key, the
                ' next line is treated as more locality text. Localidad is empty here, so that
                ' line becomes the locality without advancing numLinea. It is then also passed to
                ' AsignarProvinciaDniB.
                If numLineasTotal = 10 OrElse (Not Diccionarios.Provincias.ExisteClave(arrOCRLimp(numLinea + 2)) AndAlso numLineasTotal = 9) Then
                    Dim Localidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 2))))
                    If Not String.IsNullOrEmpty(Localidad) Then
                        AsignarLocalidad(QuitarAcentosLeidosOCR(Localidad))
                    End If
                End If
            Else
                ' The same test applies when a locality is already present. The line is appended
                ' after vbCr and numLinea advances, so the province is read one line lower.
                If numLineasTotal = 10 OrElse (Not Diccionarios.Provincias.ExisteClave(arrOCRLimp(numLinea + 2)) AndAlso numLineasTotal = 9) Then
                    Dim Localidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 2))))
                    If Not String.IsNullOrEmpty(Localidad) Then
                        _DNI.Localidad = _DNI.Localidad + vbCr + QuitarAcentosLeidosOCR(Localidad)
                        numLinea += 1
                    End If
                End If
            End If

            If Not AsignarProvinciaDniB(arrOCRLimp(numLinea + 2)) Then
                NumeroCamposABlanco += 1
            End If
            AsignarLugarNacimiento(arrOCRLimp(numLinea + 3))
            If _DNI.LugarNacimiento = "" Then
                NumeroCamposABlanco += 1

            End If
            ' With an upper bound of 10, the line after the birthplace is appended to it after
            ' vbCr. numLinea advances again before the birth province and parents are read.
            If (numLineasTotal = 9 AndAlso numLinea = 0) OrElse numLineasTotal = 10 Then   '9:Escorial Madrid
                _DNI.LugarNacimiento = _DNI.LugarNacimiento + vbCr + ArreglarPosibleLetras(arrOCRLimp(numLinea + 4))
                numLinea += 1
            End If

            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 4))))
            AsignarPadres_eDniB(arrOCRLimp(numLinea + 5))

        Catch ex As Exception

        End Try
        Return oResultado


    End Function

    ''' <summary>
    ''' Lectura de los datos de la cara B del eDNI 3.0
    ''' </summary>
    ''' <remarks></remarks>
    ''' <returns></returns>
    Public Function ObtenerDatos_eDni30B(ByVal arrOCRLimp() As String) As Resultado
        ' Dispatcher for the back side. LimpiarArrayOCRColumnaTituloeDni30B cleans the array,
        ' ArrayOCRDesestructCompletoeDni30 classifies where the MRZ lines fell, and the matching
        ' reader is returned. Unclassified arrays go through the address-swap checks and then a
        ' default layout, chosen by line count, with the address first and the MRZ last.
        ' Exceptions are swallowed and Correcto is returned.
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Dim NumeroCamposABlanco As Integer = 0
        Dim col As New Collection
        Try
            arrOCRLimp = LimpiarArrayOCRColumnaTituloeDni30B(arrOCRLimp)

            Select Case ArrayOCRDesestructCompletoeDni30(arrOCRLimp)

                Case TiposArrayDesectructuradoeDNI30.ArrayIcaoen012Invertido

                    Return ObtenerDatos_eDni30B_Leidoalreves(arrOCRLimp)

                Case TiposArrayDesectructuradoeDNI30.Array9Icaoen234

                    Return ObtenerDatos_eDni30B_Desectructurado(arrOCRLimp)

                Case TiposArrayDesectructuradoeDNI30.Array9Icaoen078

                    Return ObtenerDatos_eDni30B_Desectructurado078(arrOCRLimp)

                Case TiposArrayDesectructuradoeDNI30.Array9Icaoen123
                    Return ObtenerDatos_eDni30B_Desectructurado123(arrOCRLimp)
                Case TiposArrayDesectructuradoeDNI30.Array9Icaoen345
                    Return ObtenerDatos_eDni30B_Desectructurado345(arrOCRLimp)
                Case Else
                    'La dirección y el municipio no están en su lugar. O el OCR se ha propuesto mezclarlos
                    If arrOCRLimp.Length = 9 AndAlso arrOCRLimp(7).Contains("<") AndAlso arrOCRLimp(2).Length > arrOCRLimp(0).Length AndAlso EsCadenaDomicilio(arrOCRLimp(2), True) AndAlso Diccionarios.Provincias.ExisteClave(arrOCRLimp(1)) Then
                        Return ObtenerDatos_eDni30B_Direccion3(arrOCRLimp)

                    ElseIf arrOCRLimp.Length = 9 AndAlso arrOCRLimp(7).Contains("<") AndAlso arrOCRLimp(1).Length > arrOCRLimp(0).Length AndAlso EsCadenaDomicilio(arrOCRLimp(1), True) AndAlso Diccionarios.Provincias.ExisteClave(arrOCRLimp(2)) Then
                        Return ObtenerDatos_eDni30B_Direccion2(arrOCRLimp)
                    End If
                    Dim numLineasTotal As Integer = arrOCRLimp.GetUpperBound(0)
                    Dim numLinea As Integer = 0

                    ' An upper bound below 6, meaning fewer than seven lines, returns Correcto
                    ' with nothing written.
                    If numLineasTotal < 6 Then
                        Return oResultado
                    ElseIf numLineasTotal = 7 Then
                        If Not NoleerDomicilio Then
                            AsignarDomicio(arrOCRLimp(numLinea))
                        End If

                        AsignarLocalidad(arrOCRLimp(numLinea + 1))
                        AsignarLugarNacimiento(arrOCRLimp(numLinea + 2))
                        _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 3))))
                        AsignarPadres_eDniB(arrOCRLimp(numLinea + 4))

                        If Not AsignarPrimeraLineaICAO_eDni(arrOCRLimp(numLinea + 5)) Then
                            NumeroCamposABlanco += 1
                        End If
                        AsignarSegundaLineaICaODniB(arrOCRLimp(numLinea + 6))
                        If Not AsignarTerceraLineaICaODniB(arrOCRLimp(numLinea + 7)) Then
                            NumeroCamposABlanco += 1
                        End If


                        Return oResultado
                    ElseIf numLineasTotal = 6 Then
                        If Not NoleerDomicilio Then
                            AsignarDomicio(arrOCRLimp(numLinea))
                        End If
                        AsignarLocalidad(arrOCRLimp(numLinea + 1))
                        AsignarLugarNacimiento(arrOCRLimp(numLinea + 2))

                        AsignarPadres_eDniB(arrOCRLimp(numLinea + 3))

                        If Not AsignarPrimeraLineaICAO_eDni(arrOCRLimp(numLinea + 4)) Then
                            NumeroCamposABlanco += 1
                        End If
                        AsignarSegundaLineaICaODniB(arrOCRLimp(numLinea + 5))
                        If Not AsignarTerceraLineaICaODniB(arrOCRLimp(numLinea + 6)) Then
                            NumeroCamposABlanco += 1
                        End If
                        Return oResultado

                    Else
                        If Not NoleerDomicilio Then
                            AsignarDomicio(arrOCRLimp(numLinea))
                        End If
                        AsignarLocalidad(arrOCRLimp(numLinea + 1))
                        If _DNI.Localidad = "" Then
                            NumeroCamposABlanco += 1
                            'Si la siguiente línea está leida, la asignamos
                            If numLineasTotal = 10 OrElse (Not Diccionarios.Provincias.ExisteClave(arrOCRLimp(numLinea + 2)) AndAlso numLineasTotal = 9) Then
                                Dim Localidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 2))))
                                If Not String.IsNullOrEmpty(Localidad) Then
                                    AsignarLocalidad(Localidad)
                                End If
                            End If
                        Else
                            If numLineasTotal = 10 OrElse (Not Diccionarios.Provincias.ExisteClave(arrOCRLimp(numLinea + 2)) AndAlso numLineasTotal = 9) Then
                                Dim Localidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 2))))
                                If Not String.IsNullOrEmpty(Localidad) Then
                                    _DNI.Localidad = _DNI.Localidad + vbCr + QuitarAcentosLeidosOCR(Localidad)
                                    numLinea = numLinea + 1
                                End If
                            End If
                        End If

                        If Not AsignarProvinciaDniB(arrOCRLimp(numLinea + 2)) Then
                            NumeroCamposABlanco += 1
                        End If

                        AsignarLugarNacimiento(arrOCRLimp(numLinea + 3))
                        If _DNI.LugarNacimiento = "" Then
                            NumeroCamposABlanco += 1

                        End If
                        If (numLineasTotal = 9 AndAlso numLinea = 0) OrElse numLineasTotal = 10 Then   '9:Escorial Madrid
                            ' The joined text is passed through AsignarLugarNacimiento again, so
                            ' the corrections also run over the appended line.
                            _DNI.LugarNacimiento = _DNI.LugarNacimiento + vbCr + arrOCRLimp(numLinea + 4)
                            AsignarLugarNacimiento(_DNI.LugarNacimiento)
                            numLinea = numLinea + 1
                        End If

                        _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 4))))
                        AsignarPadres_eDniB(arrOCRLimp(numLinea + 5))
                        If arrOCRLimp.GetUpperBound(0) >= 8 Then
                            If Not AsignarPrimeraLineaICAO_eDni(arrOCRLimp(numLinea + 6)) Then
                                NumeroCamposABlanco += 1
                            End If
                            AsignarSegundaLineaICaODniB(arrOCRLimp(numLinea + 7))
                            If Not AsignarTerceraLineaICaODniB(arrOCRLimp(numLinea + 8)) Then
                                NumeroCamposABlanco += 1
                            End If
                        End If
                        Return oResultado
                    End If


            End Select
        Catch ex As Exception
        End Try
        Return oResultado
    End Function

    ''' <summary>
    ''' Asigna el domicilio a partir de las primeras líneas
    ''' </summary> 
    ''' <remarks></remarks>
    ''' <returns></returns>
    Public Function ObtenerDatos_eDni30B_Direccion(ByVal arrOCRLimp() As String) As Resultado
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Try
            If arrOCRLimp.GetUpperBound(0) = 0 Then
                AsignarDomicio(arrOCRLimp(0))
            ElseIf arrOCRLimp.GetUpperBound(0) = 1 Then
                If arrOCRLimp(0).Length >= arrOCRLimp(1).Length OrElse arrOCRLimp(0).Length >= 15 Then
                    AsignarDomicio(arrOCRLimp(0))
                Else
                    AsignarDomicio(arrOCRLimp(1))
                End If
            Else
                If arrOCRLimp(0).Length >= arrOCRLimp(1).Length Then
                    AsignarDomicio(arrOCRLimp(0))
                Else
                    AsignarDomicio(arrOCRLimp(1))
                End If
            End If

        Catch ex As Exception

        End Try
        Return oResultado
    End Function

    ''' <summary>
    ''' Lectura de la cara B con las líneas ICAO en las posiciones 2, 3 y 4
    ''' </summary>
    ''' <param name="arrOCRLimp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObtenerDatos_eDni30B_Desectructurado(ByVal arrOCRLimp() As String) As Resultado
        ' Fixed mapping: address 0, locality 1, MRZ 2–4, province 5, birthplace 6, birth province
        ' 7, parents 8. Lines past index 8 are ignored, and a shorter array stops at the first
        ' missing index.
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Dim numCampos As Integer = 0
        Try
            Dim numLineasTotal As Integer = arrOCRLimp.GetUpperBound(0)
            Dim numLinea As Integer = 0
            numLinea = 0
            If Not NoleerDomicilio Then
                AsignarDomicio(arrOCRLimp(numLinea))
            End If
            AsignarLocalidad(arrOCRLimp(numLinea + 1))
            If Not AsignarPrimeraLineaICAO_eDni(arrOCRLimp(numLinea + 2)) Then
                numCampos += 1
            End If
            If Not AsignarSegundaLineaICaODniB(arrOCRLimp(numLinea + 3)) Then
                numCampos += 1
            End If
            If Not AsignarTerceraLineaICaODniB(arrOCRLimp(numLinea + 4)) Then
                numCampos += 1
            End If
            If Not AsignarProvinciaDniB(arrOCRLimp(numLinea + 5)) Then
                numCampos += 1
            End If
            AsignarLugarNacimiento(arrOCRLimp(numLinea + 6))
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 7))))
            AsignarPadres_eDniB(arrOCRLimp(numLinea + 8))

        Catch ex As Exception

        End Try
        Return oResultado

    End Function
    ''' <summary>
    ''' Lectura de la cara B con las líneas ICAO en las posiciones 0, 7 y 8
    ''' </summary>
    ''' <param name="arrOCRLimp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObtenerDatos_eDni30B_Desectructurado078(ByVal arrOCRLimp() As String) As Resultado
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Try
            Dim numLineasTotal As Integer = arrOCRLimp.GetUpperBound(0)
            Dim numLinea As Integer = 0
            numLinea = 0
            AsignarPrimeraLineaICAO_eDni(arrOCRLimp(numLinea))
            If Not NoleerDomicilio Then
                AsignarDomicio(arrOCRLimp(numLinea + 1))
            End If
            AsignarLocalidad(arrOCRLimp(numLinea + 2))
            AsignarProvinciaDniB(arrOCRLimp(numLinea + 3))
            AsignarLugarNacimiento(arrOCRLimp(numLinea + 4))
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 5))))
            AsignarPadres_eDniB(arrOCRLimp(numLinea + 6))
            AsignarSegundaLineaICaODniB(arrOCRLimp(numLinea + 7))
            AsignarTerceraLineaICaODniB(arrOCRLimp(numLinea + 8))

        Catch ex As Exception

        End Try

        Return oResultado

    End Function
    ''' <summary>
    ''' Lectura de la cara B con las líneas ICAO en las posiciones 1, 2 y 3
    ''' </summary>
    ''' <param name="arrOCRLimp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObtenerDatos_eDni30B_Desectructurado123(ByVal arrOCRLimp() As String) As Resultado
        ' Fixed mapping: address 0, MRZ 1–3, locality 4, province 5, birthplace 6, birth province
        ' 7, parents 8. The second and third MRZ lines are parsed last, so an array shorter than
        ' nine lines throws at index 8 before they are read.
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Try
            Dim numLineasTotal As Integer = arrOCRLimp.GetUpperBound(0)
            Dim numLinea As Integer = 0
            numLinea = 0
            AsignarPrimeraLineaICAO_eDni(arrOCRLimp(numLinea + 1))
            If Not NoleerDomicilio Then
                AsignarDomicio(arrOCRLimp(numLinea))
            End If

            AsignarLocalidad(arrOCRLimp(numLinea + 4))
            AsignarProvinciaDniB(arrOCRLimp(numLinea + 5))
            AsignarLugarNacimiento(arrOCRLimp(numLinea + 6))
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 7))))
            AsignarPadres_eDniB(arrOCRLimp(numLinea + 8))

            AsignarSegundaLineaICaODniB(arrOCRLimp(numLinea + 2))
            AsignarTerceraLineaICaODniB(arrOCRLimp(numLinea + 3))

        Catch ex As Exception

        End Try

        Return oResultado

    End Function
    ''' <summary>
    ''' Lectura de la cara B con las líneas ICAO en las posiciones 3, 4 y 5
    ''' </summary>
    ''' <param name="arrOCRLimp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObtenerDatos_eDni30B_Desectructurado345(ByVal arrOCRLimp() As String) As Resultado
        ' Fixed mapping: locality 0, province 1, address 2, MRZ 3–5, birthplace 6, birth province
        ' 7, parents 8. As with the 1-2-3 reader, the second and third MRZ lines are parsed after
        ' every other field.
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Try
            Dim numLineasTotal As Integer = arrOCRLimp.GetUpperBound(0)
            Dim numLinea As Integer = 0
            numLinea = 0
            AsignarPrimeraLineaICAO_eDni(arrOCRLimp(numLinea + 3))
            If Not NoleerDomicilio Then
                AsignarDomicio(arrOCRLimp(numLinea + 2))
            End If
            AsignarLocalidad(arrOCRLimp(numLinea))
            AsignarProvinciaDniB(arrOCRLimp(numLinea + 1))
            AsignarLugarNacimiento(arrOCRLimp(numLinea + 6))
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 7))))
            AsignarPadres_eDniB(arrOCRLimp(numLinea + 8))

            AsignarSegundaLineaICaODniB(arrOCRLimp(numLinea + 4))
            AsignarTerceraLineaICaODniB(arrOCRLimp(numLinea + 5))

        Catch ex As Exception

        End Try

        Return oResultado

    End Function

    ''' <summary>
    ''' Lectura de la cara B con la localidad en la primera línea y el domicilio en la tercera
    ''' </summary>
    ''' <param name="arrOCRLimp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObtenerDatos_eDni30B_Direccion3(ByVal arrOCRLimp() As String) As Resultado
        ' Fixed mapping: locality 0, province 1, address 2, birthplace 3, birth province 4,
        ' parents 5, MRZ 6–8.
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Try
            Dim numLineasTotal As Integer = arrOCRLimp.GetUpperBound(0)
            Dim numLinea As Integer = 0
            numLinea = 0
            AsignarPrimeraLineaICAO_eDni(arrOCRLimp(numLinea + 6))
            If Not NoleerDomicilio Then
                AsignarDomicio(arrOCRLimp(numLinea + 2))
            End If
            AsignarLocalidad(arrOCRLimp(numLinea))
            AsignarProvinciaDniB(arrOCRLimp(numLinea + 1))
            AsignarLugarNacimiento(arrOCRLimp(numLinea + 3))
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 4))))
            AsignarPadres_eDniB(arrOCRLimp(numLinea + 5))
            AsignarSegundaLineaICaODniB(arrOCRLimp(numLinea + 7))
            AsignarTerceraLineaICaODniB(arrOCRLimp(numLinea + 8))

        Catch ex As Exception

        End Try

        Return oResultado

    End Function
    ''' <summary>
    ''' ObtenerDatos_eDni30B_Direccion2
    ''' </summary> 
    ''' <remarks></remarks>
    ''' <returns></returns>
    Public Function ObtenerDatos_eDni30B_Direccion2(ByVal arrOCRLimp() As String) As Resultado
        ' Fixed mapping: locality 0, address 1, province 2, birthplace 3, birth province 4,
        ' parents 5, MRZ 6–8.
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Try
            Dim numLineasTotal As Integer = arrOCRLimp.GetUpperBound(0)
            Dim numLinea As Integer = 0
            numLinea = 0
            AsignarPrimeraLineaICAO_eDni(arrOCRLimp(numLinea + 6))
            If Not NoleerDomicilio Then
                AsignarDomicio(arrOCRLimp(numLinea + 1))
            End If
            AsignarLocalidad(arrOCRLimp(numLinea))
            AsignarProvinciaDniB(arrOCRLimp(numLinea + 2))
            AsignarLugarNacimiento(arrOCRLimp(numLinea + 3))
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 4))))
            AsignarPadres_eDniB(arrOCRLimp(numLinea + 5))
            AsignarSegundaLineaICaODniB(arrOCRLimp(numLinea + 7))
            AsignarTerceraLineaICaODniB(arrOCRLimp(numLinea + 8))

        Catch ex As Exception

        End Try

        Return oResultado

    End Function

    ''' <summary>
    ''' Lectura de los datos de la cara B sin las líneas ICAO
    ''' </summary> 
    ''' <remarks></remarks>
    ''' <returns></returns>
    Public Function ObtenerDatos_eDni30B_SoloDatos(ByVal arrOCRLimp() As String) As Resultado
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto
        Dim NumeroCamposABlanco As Integer = 0
        Dim col As New Collection
        Try
            Dim numLineasTotal As Integer = arrOCRLimp.GetUpperBound(0)
            Dim numLinea As Integer = -1

            If numLineasTotal < 3 Then
                Return oResultado
            ElseIf numLineasTotal = 3 Then
                If Diccionarios.Provincias.ExisteClave(arrOCRLimp(0)) Then
                    If Not AsignarProvinciaDniB(arrOCRLimp(0)) Then
                        NumeroCamposABlanco += 1
                    End If
                    AsignarLugarNacimiento(arrOCRLimp(1))
                    If _DNI.LugarNacimiento = "" Then
                        NumeroCamposABlanco += 1

                    End If
                    _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(2))))
                    AsignarPadres_eDniB(arrOCRLimp(3))
                Else
                    AsignarLocalidad(arrOCRLimp(0))
                    If _DNI.Localidad = "" Then
                        NumeroCamposABlanco += 1
                    End If
                    If Not AsignarProvinciaDniB(arrOCRLimp(1)) Then
                        NumeroCamposABlanco += 1
                    End If
                    AsignarLugarNacimiento(arrOCRLimp(2))
                    If _DNI.LugarNacimiento = "" Then
                        NumeroCamposABlanco += 1

                    End If
                    AsignarPadres_eDniB(arrOCRLimp(3))

                End If

                Return oResultado
            ElseIf numLineasTotal > 4 Then
                arrOCRLimp = ArrayDatosCorregirPadresDivididoseDNI30(arrOCRLimp)
                numLineasTotal = arrOCRLimp.GetUpperBound(0)
            End If

            AsignarLocalidad(arrOCRLimp(numLinea + 1))
            If _DNI.Localidad = "" Then
                NumeroCamposABlanco += 1
                If numLineasTotal = 10 OrElse (Not Diccionarios.Provincias.ExisteClave(arrOCRLimp(numLinea + 2)) AndAlso numLineasTotal = 9) Then
                    Dim Localidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 2))))
                    If Not String.IsNullOrEmpty(Localidad) Then
                        AsignarLocalidad(Localidad)
                    End If
                End If
            Else
                If numLineasTotal = 5 AndAlso (Not Diccionarios.Provincias.ExisteClave(arrOCRLimp(numLinea + 2))) Then
                    Dim Localidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 2))))
                    If Not String.IsNullOrEmpty(Localidad) Then
                        _DNI.Localidad = _DNI.Localidad + vbCr + QuitarAcentosLeidosOCR(Localidad)
                        numLinea = numLinea + 1
                    End If
                ElseIf numLineasTotal = 6 Then
                    If Not Diccionarios.Provincias.ExisteClave(arrOCRLimp(numLinea + 2)) AndAlso Diccionarios.Provincias.ExisteClave(arrOCRLimp(numLinea + 3)) Then
                        Dim Localidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 2))))
                        If Not String.IsNullOrEmpty(Localidad) Then
                            _DNI.Localidad = _DNI.Localidad + vbCr + QuitarAcentosLeidosOCR(Localidad)
                            numLinea = numLinea + 1
                        End If

                    End If

                End If
            End If

            If Not AsignarProvinciaDniB(arrOCRLimp(numLinea + 2)) Then
                NumeroCamposABlanco = NumeroCamposABlanco + 1
            End If
            AsignarLugarNacimiento(arrOCRLimp(numLinea + 3))
            If _DNI.LugarNacimiento = "" Then
                NumeroCamposABlanco = NumeroCamposABlanco + 1

            End If
            If (numLineasTotal = 5 AndAlso numLinea = -1) OrElse numLineasTotal = 6 Then
                If _DNI.LugarNacimiento = "" Then
                    _DNI.LugarNacimiento = arrOCRLimp(numLinea + 4)

                Else
                    _DNI.LugarNacimiento = _DNI.LugarNacimiento + vbCr + arrOCRLimp(numLinea + 4)
                End If
                AsignarLugarNacimiento(_DNI.LugarNacimiento)
                numLinea = numLinea + 1

            End If
            If numLineasTotal > 3 Then
                _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(numLinea + 4))))
                ' When the cleaned birth province is not a dictionary key but the raw line without
                ' spaces is, the raw form is stored instead.
                If Not Diccionarios.Provincias.ExisteClave(_DNI.ProvinciaNacimiento) AndAlso Diccionarios.Provincias.ExisteClave(arrOCRLimp(numLinea + 4).Replace(" ", "")) Then
                    _DNI.ProvinciaNacimiento = arrOCRLimp(numLinea + 4).Replace(" ", "")

                End If

                AsignarPadres_eDniB(arrOCRLimp(numLinea + 5))
            End If

        Catch ex As Exception
            Return oResultado
        End Try
        Return oResultado

    End Function


#End Region

#Region "Número de soporte cara A"
    ''' <summary>
    ''' Obtiene el número de soporte de la cara A
    ''' </summary>
    ''' <param name="arrOCRLimp"></param>
    ''' <returns></returns>
    Public Function ObtenerDatos_eDniA30_NumeroSoporte(ByVal arrOCRLimp() As String) As Resultado
        ' Finds the front-side support number from the bottom line upwards. The first line with
        ' seven or more non-space characters is used whole when it has nine or fewer, and cut to
        ' nine characters otherwise. Exceptions are swallowed, and the result is always Correcto.
        Dim oResultado As New Resultado
        Dim scadena As String = ""
        Dim strOCR As String = ""
        Dim cadena As String = ""
        oResultado.Codigo = EResultado.Correcto

        Dim LeidoNumeroSoporte As Boolean = False
        Dim nLinea As Integer = arrOCRLimp.GetUpperBound(0)
        Dim col As New Collection
        Try
            ' A single blank line returns at once. An empty array throws on index -1, which the
            ' Catch absorbs, still returning Correcto.
            If String.IsNullOrEmpty(arrOCRLimp(nLinea).Replace(" ", "").Replace(vbLf, "").Trim) AndAlso arrOCRLimp.GetUpperBound(0) = 0 Then
                Return oResultado
            End If
            While nLinea >= 0
                strOCR = arrOCRLimp(nLinea).Replace(vbLf, "").Trim
                cadena = strOCR.Replace(" ", "")
                If Not LeidoNumeroSoporte AndAlso cadena.Length >= 7 Then
                    Dim uiposCorte As Integer = strOCR.IndexOf(" ")
                    If cadena.Length <= 9 Then
                        _DNI.NumeroSoporteCaraA = cadena
                    Else
                        ' A first space at index 1 marks a one-character prefix, which is skipped.
                        ' Example: "X ABC123456 7" becomes "XABC1234567", and the nine characters
                        ' from position 1 give "ABC123456".
                        If uiposCorte = 1 Then
                            strOCR = Trim(cadena.Substring(1, 9))
                        Else
                            strOCR = Trim(cadena.Substring(0, 9))
                        End If

                        _DNI.NumeroSoporteCaraA = strOCR
                    End If
                    LeidoNumeroSoporte = True
                    Exit While
                Else
                    If Not LeidoNumeroSoporte AndAlso strOCR.Replace(" ", "").Length > 2 Then
                        col.Add(strOCR)
                    End If
                    LeidoNumeroSoporte = False
                End If
                nLinea = nLinea - 1
            End While


            ' The fallback runs only while NumeroSoporteCaraA is empty, counting a value left by
            ' an earlier call as filled. Queued lines of 7 or 8 characters are kept as they are,
            ' and later entries overwrite earlier ones.
            If String.IsNullOrEmpty(_DNI.NumeroSoporteCaraA) Then
                For Each sCad As String In col
                    strOCR = sCad
                    scadena = strOCR.Replace(" ", "")
                    If scadena.Length = 8 Or scadena.Length = 7 Then
                        _DNI.NumeroSoporteCaraA = scadena
                    ElseIf scadena.Length > 8 And scadena.Length < 11 Then
                        scadena = Right(scadena, 9)
                        _DNI.NumeroSoporteCaraA = scadena
                    End If
                Next

            End If


        Catch ex As System.Exception
        End Try


        Return oResultado
    End Function



#End Region

End Class
