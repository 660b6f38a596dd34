' Fills an identity-document object, held in _DNI, from arrays of OCR text lines read off the
' front (names, sex, dates, number) and back (birthplace, parents, address, locality, province and
' the three machine-readable lines) of an eDNI card. Each public ObtenerDatos_* method sorts lines
' by position, by content checks and by which _DNI fields are still empty, then hands single lines
' to the private Asignar* parsers, which write the fields directly. Results live only in _DNI:
' every returned Resultado reports Correcto, and the ObtenerDatos methods catch and drop any
' exception, keeping whatever was set before it. The three MRZ parsers also keep the raw lines in
' the shared glProcesarMRZ holder, and because many steps fill only empty fields, the order of
' passes over one document changes what ends up stored.
Option Strict Off
Option Explicit On
Imports Lorvivex.ImageUtilities.Configuracion
''' <summary>
''' Holds only the document reference, so one instance can serve several passes over the same
''' document (first pass, Pasada2, ICAO, birthplace), each adding to or overwriting what the others
''' left.
''' </summary>
Friend Class Class_eDNIObtenerDatos

    ''' <summary>
    ''' Shared target of every method. Besides receiving results, its fields act as state: checks
    ''' such as whether FechaCaducidad, NombrePadres or Provincia are still empty decide whether a
    ''' line is wanted, and TipoDeDocumento selects between the eDNI rules and the rules for other
    ''' types.
    ''' </summary>
    Private WithEvents _DNI As obmezaDocumentoIdentidad

    Public Sub New(ByVal DNI As Object)
        ' With Option Strict Off the Object argument is converted to obmezaDocumentoIdentidad at
        ' run time, so an object of another type fails here with an InvalidCastException; Nothing
        ' is accepted and only fails once a method first reads _DNI inside its Try.
        _DNI = DNI
    End Sub

    ''' <summary>
    ''' Obtiene los datos de la cara A del DNI electrónico a partir de las líneas leídas por OCR
    ''' </summary>
    ''' <returns>El resultado del proceso.</returns>
    Public Function ObtenerDatos_eDniA(ByVal arrOCRLimp() As String) As Resultado

        ' The front side is read in one forward pass: each line is offered to the sex-line check,
        ' which also pulls the surnames and given name from the lines just above it, then to the
        ' birth and expiry date parsers, and any text left over is queued in lineasNombre. After
        ' the loop the queued lines fill the name fields still missing, long leftovers may repair
        ' an invalid date, and a birth date lying in the future is moved to FechaCaducidad.
        Dim resultado As New Resultado
        Dim sCad As String = ""
        Dim strcad As String = ""
        Dim strcad1 As String = ""

        resultado.Codigo = EResultado.Correcto

        Dim continuar As Integer = 0

        ' Per-line "already used" flag: once a step claims the current line, every later step in
        ' the same iteration skips it, and it is reset before the next line so a claim never
        ' carries over.
        Dim lineadomiciliocont As Boolean = False
        ' Stays True until names have been set from context (the lines above the sex line, or a
        ' block of three queued lines); while True, the final loop takes the first valid queued
        ' line as the first surname instead of filling the second surname or given name.
        Dim unalinea As Boolean = True
        Dim j As Integer = 0

        ' A Microsoft.VisualBasic.Collection, so items are numbered from 1; lines are added in
        ' reading order, which the grouping after the loop relies on.
        Dim lineasNombre As New Collection()

        Try
            Do While j <= arrOCRLimp.GetUpperBound(0)
                strcad = Trim(arrOCRLimp(j))

                strcad1 = strcad.Replace(" ", "").ToString()

                ' Only the first line gets this check: a string under 5 characters that
                ' EsCadenaSoloLetrasNombresValidos rejects is marked used, so it never reaches the
                ' name queue.
                If j = 0 Then
                    If strcad.Length < 5 Then
                        If EsCadenaSoloLetrasNombresValidos(strcad) = False Then
                            lineadomiciliocont = True
                        End If
                    End If
                End If

                ' An accepted line is always marked used; lines not accepted here go on through
                ' the date and name steps below.
                If EsLineaSexo_eDniCaraA(strcad) Then
                    'sabemos que ha llegado a la linea del apellido segundo(segundo apellido)
                    'Sabe si ya esta los padres y empieza aconotar los nombres
                    lineadomiciliocont = True
                    ' Lines exactly "ESP" or "ESF" pass the sex check but leave SexoCaraB
                    ' untouched. Any other accepted line is normalized: "Ñ" and "H" become "M" and
                    ' "T1" is dropped before the first character is kept, so "H T1" gives "M". If
                    ' nothing is left after the replacements, Substring(0, 1) throws and the Try
                    ' ends the whole pass with the fields set so far.
                    If strcad <> "ESP" AndAlso strcad <> "ESF" Then
                        _DNI.SexoCaraB = strcad.Replace("Ñ", "M").Replace("H", "M").Replace("T1", "").Trim

                        _DNI.SexoCaraB = _DNI.SexoCaraB.Substring(0, 1)
                    End If

                    ' Requires at least three lines above, so j - 1, j - 2 and j - 3 exist. With
                    ' the sex line at index 5, the given name comes from index 4, the second
                    ' surname from 3 and the first surname from 2, with index 1 as a fallback for
                    ' the first surname.
                    If j > 2 Then
                        'Buscamos el Pirmer nombre
                        sCad = EsCadenaSoloLetrasconSuciedadAlInicio(ArreglarPosibleLetras(arrOCRLimp(j - 1)), False)
                        If sCad <> "" Then
                            _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(sCad)
                            unalinea = False
                        End If

                        'Buscamos el SEGUNDO APELLIDO
                        sCad = EsCadenaSoloLetrasconSuciedadAlInicio(ArreglarPosibleLetras(arrOCRLimp(j - 2)), False)
                        If sCad <> "" Then
                            _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(sCad)
                            unalinea = False

                            'Buscamos el XIMER APELLIDO   (si es un error de lectura, con ARREGLAR LETRAS CONFUNDIDAS MRZ le cambiaremos los numeros en letras)                     
                            sCad = EsCadenaSoloLetrasconSuciedadAlInicio(ArreglarPosibleLetras(arrOCRLimp(j - 3)), False)
                            If sCad <> "" Then
                                ' A line three above that IsNumeric accepts is never taken as the
                                ' first surname, whatever text cleaning produced from it.
                                If IsNumeric(arrOCRLimp(j - 3)) = False Then
                                    _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(sCad)
                                    unalinea = False
                                    ' When the line three above is rejected by
                                    ' EsCadenaSoloLetrasNombresValidos or matched by
                                    ' EsCadenaBasuraConocida, the line four above replaces it, but
                                    ' only if j > 3 and its cleaned text is longer than 3
                                    ' characters; otherwise the value already stored from j - 3
                                    ' stays. Unlike the other candidates, this one skips
                                    ' ArreglarPosibleLetras.
                                    If (EsCadenaSoloLetrasNombresValidos(arrOCRLimp(j - 3)) = False OrElse EsCadenaBasuraConocida(arrOCRLimp(j - 3))) Then
                                        If j > 3 Then
                                            sCad = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(j - 4), False)
                                            If sCad <> "" Then
                                                If sCad.Length > 3 Then
                                                    _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(sCad)
                                                End If
                                            End If
                                        End If

                                    End If
                                End If

                            End If
                        Else
                            'Buscamos el XIMER APELLIDO   (si es un error de lectura, con ARREGLAR LETRAS CONFUNDIDAS MRZ le cambiaremos los numeros en letras)        
                            sCad = EsCadenaSoloLetrasconSuciedadAlInicio(ArreglarPosibleLetras(arrOCRLimp(j - 3)), False)
                            If sCad <> "" Then
                                _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(sCad)
                                unalinea = False

                                'Buscamos el XIMER APELLIDO   (si es un error de lectura, con ARREGLAR LETRAS CONFUNDIDAS MRZ le cambiaremos los numeros en letras)                     
                                If j > 3 Then
                                    sCad = EsCadenaSoloLetrasconSuciedadAlInicio(ArreglarPosibleLetras(arrOCRLimp(j - 4)), False)
                                    If sCad <> "" Then
                                        _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(sCad)

                                    End If
                                End If

                            End If
                        End If
                        lineadomiciliocont = True

                    End If

                End If

                ' Any line of 4 or fewer non-space characters that EsCadenaSoloLetras rejects,
                ' such as a short run of digits and symbols, is marked used here, so neither the
                ' date parsers nor the name queue see it.
                If lineadomiciliocont = False Then
                    If strcad1.Length <= 4 Then
                        If EsCadenaSoloLetras(strcad) = False Then
                            lineadomiciliocont = True
                        End If
                    End If
                End If

                ' Dates are assigned only while empty and birth is tried first, so for an eDNI the
                ' first line holding a date becomes FechaNacimientoCaraA and the next one
                ' FechaCaducidad. The order of the date lines therefore decides which is which,
                ' and the check after the loop corrects a birth date that lies in the future.
                If _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI Then

                    If lineadomiciliocont = False Then
                        If String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) Then
                            If AsignarFechaNac_eDniCaraA(strcad) Then
                                lineadomiciliocont = True
                            End If
                        End If
                    End If


                    If lineadomiciliocont = False Then
                        If String.IsNullOrEmpty(_DNI.FechaCaducidad) Then
                            If AsignarFechaCad_eDniCaraA(strcad) Then
                                lineadomiciliocont = True
                            End If
                        End If
                    End If

                Else

                    ' For any other TipoDeDocumento, dates are not accepted from the first two
                    ' lines (j > 1), and the expiry goes through AsignarFechaCad_eDniCaraA30,
                    ' which looks at the last 8 characters first.
                    If lineadomiciliocont = False Then
                        If String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) Then
                            If j > 1 Then
                                If AsignarFechaNac_eDniCaraA(strcad) Then
                                    lineadomiciliocont = True

                                End If
                            End If
                        End If
                    End If


                    'asignar FechaCaducidad en DNI30
                    If lineadomiciliocont = False Then
                        If String.IsNullOrEmpty(_DNI.FechaCaducidad) Then
                            If j > 1 Then
                                ' AsignarFechaCad_eDniCaraA30 returns True for every line of 8 or
                                ' more non-space characters even when no date is found. So while
                                ' FechaCaducidad is still empty, every such line from the third
                                ' onward is marked used and kept out of the name queue.
                                If AsignarFechaCad_eDniCaraA30(strcad) Then
                                    lineadomiciliocont = True

                                End If
                            End If
                        End If
                    End If
                End If

                'asignar NOMBRE y APellidos
                If lineadomiciliocont = False Then
                    ' A queued name line needs more than 2 non-space characters, must not be
                    ' rejected by EsCadenaSoloLetrasConsonantes, and must not contain "IDESP" or
                    ' end in "ESP" or "ESF", which keeps lines carrying those markers out of the
                    ' names.
                    If strcad.Replace(" ", "").Length > 2 Then
                        If EsCadenaSoloLetrasConsonantes(strcad) = False Then
                            If strcad.IndexOf("IDESP") < 0 Then
                                If strcad.EndsWith("ESP") = False Then
                                    If strcad.EndsWith("ESF") = False Then
                                        lineasNombre.Add(strcad)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                lineadomiciliocont = False
                j = j + 1
            Loop

            ' The block rule runs only with at least four queued lines, and only when names were
            ' not fixed from context or the given name is still empty. Indexes are 1-based: items
            ' 2, 3 and 4 are tried first, skipping item 1, and items 1, 2 and 3 only if that
            ' fails. All three must pass EsCadenaSoloLetrasNombresValidos, the last one after
            ' ArreglarPosibleLetras in the first case.
            If lineasNombre.Count >= 4 And (unalinea = True Or String.IsNullOrEmpty(_DNI.NombrePropioBis)) Then

                If EsCadenaSoloLetrasNombresValidos(lineasNombre(2)) AndAlso EsCadenaSoloLetrasNombresValidos(lineasNombre(3)) AndAlso EsCadenaSoloLetrasNombresValidos(ArreglarPosibleLetras(lineasNombre(4))) Then
                    _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(lineasNombre(2)))
                    _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(lineasNombre(3)))
                    _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(lineasNombre(4)))
                    ' Removing item 1 four times drops the skipped line and the three used ones.
                    ' With six queued lines, only the old items 5 and 6 remain, now as items 1 and
                    ' 2, for the loop below.
                    lineasNombre.Remove(1)
                    lineasNombre.Remove(1)
                    lineasNombre.Remove(1)
                    lineasNombre.Remove(1)
                    unalinea = False
                ElseIf EsCadenaSoloLetrasNombresValidos(lineasNombre(1)) AndAlso EsCadenaSoloLetrasNombresValidos(lineasNombre(2)) AndAlso EsCadenaSoloLetrasNombresValidos(lineasNombre(3)) Then
                    _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(lineasNombre(1)))
                    _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(lineasNombre(2)))
                    _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(lineasNombre(3)))
                    ' Three removals here, since the block started at item 1; with five queued
                    ' lines the old items 4 and 5 remain.
                    lineasNombre.Remove(1)
                    lineasNombre.Remove(1)
                    lineasNombre.Remove(1)

                    unalinea = False
                End If

            End If

            ' The leftovers are read in order, and the loop variable reuses strcad. While unalinea
            ' is True, the first valid line becomes the first surname. After that, lines fill the
            ' second surname and then the given name only while those are empty, and a line longer
            ' than 7 characters that matches none of the three names is tried as a date.
            For Each strcad In lineasNombre

                If unalinea Then
                    ' A line that passes becomes the first surname and clears unalinea, so only
                    ' one queued line is used this way.
                    If EsCadenaSoloLetrasNombresValidos(ArreglarPosibleLetras(strcad)) Then
                        If continuar = 0 Then
                            _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(strcad))
                            lineadomiciliocont = True
                            unalinea = False

                        End If


                    Else
                        ' For a line that fails the name check, leading debris is stripped with
                        ' EsCadenaSoloLetrasconSuciedadAlInicio. If the result is longer than 2
                        ' characters and valid, it replaces the first surname, but only when one
                        ' is already stored, and the new value is built from the original line
                        ' through ArreglarInicioNombres rather than from sCad.
                        sCad = EsCadenaSoloLetrasconSuciedadAlInicio(strcad, False)
                        If sCad.Length > 2 Then
                            If EsCadenaSoloLetrasNombresValidos(sCad) Then
                                If String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroBis) = False Then
                                    _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(strcad))

                                    lineadomiciliocont = True
                                    unalinea = False

                                End If

                            End If
                        End If

                    End If

                ElseIf (strcad.Length > 2 AndAlso String.IsNullOrEmpty(_DNI.NombreApellidoSegundoBis) AndAlso EsCadenaSoloLetrasNombresValidos(strcad)) Then
                    _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(strcad))
                ElseIf (strcad.Length > 2 AndAlso String.IsNullOrEmpty(_DNI.NombrePropioBis) AndAlso EsCadenaSoloLetrasNombresValidos(ArreglarPosibleLetras(strcad))) Then
                    ' The raw line is compared with the stored, already cleaned surnames, so it is
                    ' skipped only when it matches one of them exactly as read.
                    If strcad <> _DNI.NombreApellidoPrimeroBis AndAlso strcad <> _DNI.NombreApellidoSegundoBis Then

                        _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(strcad))

                    End If

                ElseIf (strcad.Length > 7 AndAlso (ArreglarNombresyApellidosOCRB(strcad) <> _DNI.NombreApellidoSegundoBis AndAlso ArreglarNombresyApellidosOCRB(strcad) <> _DNI.NombrePropioBis AndAlso ArreglarNombresyApellidosOCRB(strcad) <> _DNI.NombreApellidoPrimeroBis)) Then


                    'DNI y cod que empieza por 7, o 8 en numero   
                    'Dni Letra(Normal en los 2 casos)
                    sCad = ObtenerFechas_eDniCarA(strcad)
                    If sCad <> "" Then
                        ' A found date is kept only if IsDate accepts it after DarFormatoFeccha,
                        ' and it only repairs a field holding an invalid date. An invalid
                        ' FechaCaducidad is replaced first; with a valid one, an invalid birth
                        ' date is replaced; with no expiry, an invalid birth date is replaced. An
                        ' empty field is never filled here.
                        If IsDate(DarFormatoFeccha(sCad, True)) Then


                            'Dni Normal
                            If String.IsNullOrEmpty(_DNI.FechaCaducidad) = False Then
                                If IsDate(DarFormatoFeccha(_DNI.FechaCaducidad, True)) = False Then
                                    _DNI.FechaCaducidad = sCad
                                Else
                                    If String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) = False Then
                                        If IsDate(DarFormatoFeccha(_DNI.FechaNacimientoCaraA, True)) = False Then
                                            _DNI.FechaNacimientoCaraA = sCad
                                        End If

                                    End If
                                End If
                            ElseIf String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) = False Then
                                If IsDate(DarFormatoFeccha(_DNI.FechaNacimientoCaraA, True)) = False Then
                                    _DNI.FechaNacimientoCaraA = sCad
                                End If

                            End If

                        End If


                    End If
                End If
            Next

            ' If only a birth date was found and it parses, a negative day count from it to today
            ' means it lies in the future; one year ahead gives about -365. It is then taken as
            ' the expiry: it moves to FechaCaducidad and the birth date is cleared.
            If String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) = False Then
                Dim fecha As Date
                If Date.TryParse(DarFormatoFeccha(_DNI.FechaNacimientoCaraA, True), fecha) Then
                    If DateDiff(DateInterval.Day, fecha, Date.Today()) < 0 Then
                        _DNI.FechaCaducidad = _DNI.FechaNacimientoCaraA
                        _DNI.FechaNacimientoCaraA = ""
                    End If
                End If

            End If

        Catch ex As Exception
        End Try

        ' Codigo is set to Correcto at the start and never changed, also when the Try dropped an
        ' exception, so callers must judge success from the _DNI fields.
        Return resultado
    End Function

    ''' <summary>
    ''' The document number is searched from the last line upward. The first line with 7 or more
    ''' characters, after removing spaces and line feeds, is normalized and stored in
    ''' NumerDocumentoCaraA, and the scan stops there. Lines of 3 to 6 characters passed on the way
    ''' are kept in lineaLimpiaNumeroDocumento for the fallback below, which runs only if no number
    ''' was stored.
    ''' </summary>
    Public Function ObtenerDatos_eDniA_Numero(ByVal arrOCRLimp() As String) As Resultado

        Dim resultado As New Resultado
        Dim sCadAux As String = ""
        Dim strcad As String = ""
        resultado.Codigo = EResultado.Correcto

        Dim continuar As Boolean = False

        ' Index of the last line. An empty array gives -1, so the first access below throws and
        ' the Try drops it, leaving _DNI unchanged.
        Dim j As Integer = arrOCRLimp.GetUpperBound(0)
        Dim lineaLimpiaNumeroDocumento As New Microsoft.VisualBasic.Collection

        Try
            'Sabemos que es la primera linea
            If String.IsNullOrEmpty(arrOCRLimp(j).Replace(" ", "").Replace(vbLf, "").Trim) AndAlso arrOCRLimp.GetUpperBound(0) = 0 Then
                Return resultado
            End If

            Do While j >= 0
                strcad = arrOCRLimp(j).Replace(" ", "").Replace(vbLf, "").Trim

                If continuar = False Then
                    ' Lengths 7 to 9 are stored as read, and longer strings are cut. One ending in
                    ' "/X" keeps its first 9 characters plus "A", so the 11-character
                    ' "12345678Z/X" gives "12345678ZA". Exactly 10 characters ending in "11" or
                    ' "!!" keep the first 8 plus "W", so "1234567811" gives "12345678W". Any other
                    ' 10 stays whole, and longer ones keep their first 10.
                    If strcad.Length >= 7 Then 'Antes era 9
                        If strcad.Length <= 9 Then
                            _DNI.NumerDocumentoCaraA = strcad
                        Else
                            If strcad.EndsWith("/X") Then
                                strcad = Trim(strcad.Substring(0, 9)) + "A" 'EN ESTOS CASOS SON DNI 30
                            ElseIf strcad.Length = 10 Then
                                If strcad.EndsWith("11") OrElse strcad.EndsWith("!!") Then
                                    strcad = Trim(strcad.Substring(0, 8)) + "W"
                                Else
                                    strcad = Trim(strcad.Substring(0, 10))
                                End If

                            Else
                                'EN ESTOS CASOS SON DNI 30
                                strcad = Trim(strcad.Substring(0, 10))
                            End If

                            ''SOLO EN CASO DE NUMERO DE 9 DIGITOS (con letra del dif o X)
                            _DNI.NumerDocumentoCaraA = strcad

                        End If
                        ' Forcing j to 0 makes the decrement below end the loop, so only the
                        ' lowest qualifying line is used and the lines above it are never
                        ' examined.
                        continuar = True
                        j = 0
                    Else
                        ' Only reached for lines under 7 characters; anything of 2 or fewer
                        ' characters is dropped.
                        If strcad.Replace(" ", "").Length > 2 Then
                            lineaLimpiaNumeroDocumento.Add(strcad)
                        End If
                    End If
                End If
                continuar = False
                j -= 1
            Loop

            If String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then
                For Each sCadAux In lineaLimpiaNumeroDocumento
                    strcad = sCadAux.Replace(" ", "")
                    'DNI Normal
                    If strcad.Length = 8 Or strcad.Length = 7 Then
                        If IsNumeric(strcad) Then
                            _DNI.NumerDocumentoCaraA = strcad
                        ElseIf Char.IsLetter(strcad, strcad.Length - 1) Then
                            strcad = strcad.Substring(0, strcad.Length - 1)
                            strcad = strcad.Replace("D", "0")
                            strcad = strcad.Replace("S", "5")
                            strcad = strcad.Replace("Q", "0")
                            strcad = strcad.Replace("Z", "2")
                            strcad = strcad.Replace("B", "8")
                            strcad = strcad.Replace("O", "0")
                            strcad = strcad & Trim(sCadAux).Chars(sCadAux.Length - 1)
                            _DNI.NumerDocumentoCaraA = strcad
                        End If
                    ElseIf strcad.Length > 8 And strcad.Length < 11 Then
                        strcad = Right(strcad, 9)
                        If IsNumeric(strcad) Then
                            _DNI.NumerDocumentoCaraA = strcad
                        ElseIf Char.IsLetter(strcad, 8) Then

                            strcad = strcad.Substring(0, 8)
                            strcad = ArreglarPosibleNumero(strcad)

                            If IsNumeric(strcad) Then
                                strcad = strcad & Trim(sCadAux).Chars(sCadAux.Length - 1)
                                _DNI.NumerDocumentoCaraA = strcad
                            End If

                        End If

                    End If

                Next
            End If


            ' Trimmed whichever path stored the number.
            If String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) = False Then
                _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoCaraA.Trim()
            End If

        Catch ex As Exception
        End Try

        Return resultado
    End Function

    ''' <summary>
    ''' The back side is first cleaned when either of the first two lines does not start with a
    ''' letter. Then one layout is chosen: machine-readable lines at the top, or, with them at the
    ''' bottom, a fixed 9-line, 8-line, short (7 or fewer) or long (10 or more) layout. Fixed
    ''' layouts read fields at offsets from a start row set by where the first '&lt;' line sits; the
    ''' short and long layouts classify each line by content and by which fields are still empty.
    ''' Birthplace and locality get a final cleanup.
    ''' </summary>
    Public Function ObtenerDatos_eDniB(ByVal arrOCRLimp() As String) As Resultado

        Dim resultado As New Resultado
        Dim strcad As String = ""

        resultado.Codigo = EResultado.Correcto

        Dim continuar As Integer = 0

        Dim lineadomiciliocont As Boolean = False
        Dim ErrorConfianza As Integer = 0

        Dim j As Integer = 0
        Dim lineasProvincia As New Collection()

        ' Receives each parser's Boolean success; ErrorConfianza counts the failures along the
        ' way.
        Dim sobraFila As Boolean = False
        Dim finiVacio As Boolean = False

        Try

            'Limpiamos el array si es primera pasada y la ocr pondria dalso positivo en la columna izquierda , evitando problema obteniendo la provincia

            If Not EsCadenaSoloLetras(arrOCRLimp(0).Substring(0, 1)) OrElse Not EsCadenaSoloLetras(arrOCRLimp(1).Substring(0, 1)) Then

                ' Runs only when the first or second line starts with something EsCadenaSoloLetras
                ' rejects. Substring(0, 1) throws on an empty first or second line, and indexing
                ' throws with fewer than two lines; either ends the pass through the Try. The
                ' reassignment changes only this method's array reference, since the parameter is
                ' ByVal.
                arrOCRLimp = LimpiarArrayOCRColumnaTituloDniB(arrOCRLimp)

            End If


            ' Machine-readable lines first: both of the first two lines have a '<' after their
            ' first character. With at least 9 lines, rows 0 to 2 are the three MRZ lines, then
            ' province at 3, birthplace at 4, parents at 5, address at 6, locality at 7 and birth
            ' province at 8. With fewer lines, nothing is assigned.
            If (arrOCRLimp(0).IndexOf("<") > 0 AndAlso arrOCRLimp(1).IndexOf("<") > 0) Then

                If arrOCRLimp.GetUpperBound(0) >= 8 Then

                    sobraFila = AsignarPrimeraLineaICAO_eDni(arrOCRLimp(0))
                    If Not sobraFila Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If

                    sobraFila = AsignarSegundaLineaICaODniB(arrOCRLimp(1))
                    If Not sobraFila Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If

                    sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(2))
                    If Not sobraFila Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If

                    sobraFila = AsignarProvinciaDniB(arrOCRLimp(3))
                    If Not sobraFila Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If

                    _DNI.Localidad = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(7), False)

                    If _DNI.Localidad = "" Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If

                    'Como las columnas son longiutudes diferente p+1 y p+2 esta ya la leemos con los NUMEROS de Soporte
                    AsignarPadres_eDniB(arrOCRLimp(5))

                    AsignarDomicio(arrOCRLimp(6))

                    'LUGAR DE NACIMIENTO
                    _DNI.LugarNacimiento = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(4), False)
                    If _DNI.LugarNacimiento = "" Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If

                    ' Stored as read, without the letter fixes the other fields get.
                    _DNI.ProvinciaNacimiento = arrOCRLimp(8)

                End If
            Else

                ' Exactly 9 lines with the MRZ at the bottom. numeroColumnas2 ends as the index of
                ' the birthplace row. It is 1 when row 0 is a name MRZ line that parsed, and 2
                ' when row 0 is the address and row 1 a name MRZ line that parsed. It is also 1
                ' when row 0 is not letters-only, row 1 is, and row 2 is a known province key;
                ' otherwise it is 0.
                If arrOCRLimp.GetUpperBound(0) = 8 Then
                    'Miramos columna de la 1ºLinea o 2ºLinea
                    Dim numeroColumnas2 As Integer = 0
                    If arrOCRLimp(0).IndexOf("<") >= 0 Then
                        sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(0))
                        If Not sobraFila Then
                            ErrorConfianza = ErrorConfianza + 1
                        Else
                            numeroColumnas2 = 1
                        End If
                    ElseIf arrOCRLimp(1).IndexOf("<") >= 0 Then
                        AsignarDomicio(arrOCRLimp(0))

                        sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(1))
                        finiVacio = True
                        If Not sobraFila Then
                            ErrorConfianza = ErrorConfianza + 1
                        Else
                            numeroColumnas2 = 2
                        End If
                    Else
                        If EsCadenaSoloLetras(arrOCRLimp(0)) = False Then

                            If EsCadenaSoloLetras(arrOCRLimp(1)) Then
                                If Diccionarios.Provincias.ExisteClave(arrOCRLimp(2)) Then
                                    AsignarDomicio(arrOCRLimp(0))
                                    numeroColumnas2 = 1
                                    finiVacio = True
                                End If
                            End If

                        End If

                    End If

                    'Buscamos el número de LINEA en la que empieza las columnas numero2 es la 2ºlinea, 3 para la 3ºlinea

                    'LUGAR DE NACIMIENTO
                    _DNI.LugarNacimiento = ArreglarPosibleLetras(arrOCRLimp(numeroColumnas2))
                    If _DNI.LugarNacimiento = "" Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If

                    'PROVINCIA DE NACIMIENTO
                    _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(arrOCRLimp(numeroColumnas2 + 1)))

                    'Como las columnas son longiutudes diferente p+1 y p+2 esta ya la leemos con los NUMEROS de Soporte
                    AsignarPadres_eDniB(arrOCRLimp(numeroColumnas2 + 2))

                    If Not finiVacio Then
                        AsignarDomicio(arrOCRLimp(numeroColumnas2 + 3))
                    Else
                        ' When the address was already read at the top there is no address row, so
                        ' the start moves back one. A start of 2 becomes 1, putting locality at 5,
                        ' province at 6 and the MRZ lines at 7 and 8.
                        numeroColumnas2 = numeroColumnas2 - 1
                    End If

                    _DNI.Localidad = ArreglarPosibleLetras(ArreglarInicioNombres(arrOCRLimp(numeroColumnas2 + 4)))
                    If _DNI.Localidad = "" Then
                        ErrorConfianza = ErrorConfianza + 1
                    Else
                        _DNI.Localidad = QuitarAcentosLeidosOCR(_DNI.Localidad)
                    End If

                    ' A province row holding "<<" is taken as a machine-readable line, so the
                    ' start moves back once more and the MRZ lines are read one row earlier.
                    If arrOCRLimp(numeroColumnas2 + 5).IndexOf("<<") >= 0 Then
                        numeroColumnas2 = numeroColumnas2 - 1
                    Else

                        sobraFila = AsignarProvinciaDniB(arrOCRLimp(numeroColumnas2 + 5))
                        If Not sobraFila Then
                            ErrorConfianza = ErrorConfianza + 1
                        End If
                    End If


                    sobraFila = AsignarPrimeraLineaICAO_eDni(arrOCRLimp(numeroColumnas2 + 6))
                    If Not sobraFila Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If

                    sobraFila = AsignarSegundaLineaICaODniB(arrOCRLimp(numeroColumnas2 + 7))
                    ' With the start still 0, the name MRZ line is expected last. If row 7 did not
                    ' parse as the second MRZ line but, with '<' removed, is valid name text, rows
                    ' 7 and 8 are swapped: 7 is read as the name line and, on success, 8 as the
                    ' second line. Otherwise row 8 is read as the name line.
                    If numeroColumnas2 = 0 Then
                        If sobraFila = False AndAlso EsCadenaSoloLetrasNombresValidos(arrOCRLimp(numeroColumnas2 + 7).Replace("<", "")) Then
                            sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(7))
                            If Not sobraFila Then
                                ErrorConfianza = ErrorConfianza + 1
                            Else
                                AsignarSegundaLineaICaODniB(arrOCRLimp(8))
                            End If
                        Else
                            sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(8))
                            If Not sobraFila Then
                                ErrorConfianza = ErrorConfianza + 1
                            End If
                        End If
                    ElseIf numeroColumnas2 = -1 Then
                        sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(8))
                        'Quitando 1 fila 7 filas
                    End If

                ElseIf arrOCRLimp.GetUpperBound(0) = 7 Then
                    'REcorremos las lineas buscando las 2ºlinea para obtener el punto de partida
                    Dim numeroFilas As Integer = 0
                    If arrOCRLimp(0).IndexOf("<") >= 0 Then
                        sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(0))
                        If Not sobraFila Then
                            ErrorConfianza = ErrorConfianza + 1
                        Else
                            numeroFilas = 1
                        End If
                    ElseIf arrOCRLimp(1).IndexOf("<") >= 0 Then
                        AsignarDomicio(arrOCRLimp(0))
                        sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(1))
                        finiVacio = True
                        If Not sobraFila Then
                            ErrorConfianza = ErrorConfianza + 1
                        Else
                            numeroFilas = 2
                        End If
                    End If

                    '(f+2 para 7 filas normales y f+3 para 8 filas)
                    'Todo en una sola linea en vez de padres:ES/ESP otro tipo lugar o provincia

                    If Not EsLineaPadreseDniB(arrOCRLimp(numeroFilas + 1)) AndAlso EsCadenaSoloLetrasConSeparadorPadres(ArreglarInicioNombres(arrOCRLimp(numeroFilas + 2))) Then
                        'LUGAR DE NACIMIENTO
                        _DNI.LugarNacimiento = ArreglarPosibleLetras(arrOCRLimp(numeroFilas))
                        If _DNI.LugarNacimiento = "" Then
                            ErrorConfianza = ErrorConfianza + 1
                        End If
                        'PROVINCIA DE NACIMIENTO
                        _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(arrOCRLimp(numeroFilas + 1)))
                    Else
                        'Te obliga a meter todo el lugar en una linea y probincia en la siguiente
                        If arrOCRLimp(numeroFilas).Length > 13 AndAlso Not arrOCRLimp(numeroFilas).Contains(" ") Then
                            'LUGAR DE NACIMIENTO
                            _DNI.LugarNacimiento = ArreglarPosibleLetras(arrOCRLimp(numeroFilas))
                            If _DNI.LugarNacimiento = "" Then
                                ErrorConfianza = ErrorConfianza + 1
                            End If
                            numeroFilas = numeroFilas - 1
                        Else
                            'PROVINCIA DE NACIMIENTO
                            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(arrOCRLimp(numeroFilas)))
                            If numeroFilas >= 0 Then
                                numeroFilas = numeroFilas - 1
                            End If

                        End If

                    End If

                    ' Parents are at row +2. With the address not yet read, a row +2 that does not
                    ' look like parents is taken as the address instead.
                    If finiVacio Then
                        '(f+2 para 7 filas normales y f+3 para 8 filas)
                        AsignarPadres_eDniB(arrOCRLimp(numeroFilas + 2))
                    Else
                        '(f+2 para 7 filas normales y f+3 para 8 filas)
                        If EsCadenaSoloLetrasConSeparadorPadres(arrOCRLimp(numeroFilas + 2)) Then
                            AsignarPadres_eDniB(arrOCRLimp(numeroFilas + 2))

                        Else
                            'SOBRA SOLO LUEGO SOBRA UNA FILA MAS
                            AsignarDomicio(arrOCRLimp(numeroFilas + 2))
                            finiVacio = True
                        End If
                    End If

                    ' If the address is still unread and row +3 is not letters-only, that row is
                    ' the address; otherwise numeroFilas moves back one, since no address row
                    ' exists there.
                    If finiVacio = False And EsCadenaSoloLetras(arrOCRLimp(numeroFilas + 3)) = False Then
                        'SOBRA SOLO LUEGO SOBRA UNA FILA MAS
                        AsignarDomicio(arrOCRLimp(numeroFilas + 3))
                        finiVacio = True
                    Else
                        numeroFilas = numeroFilas - 1
                    End If

                    ' Row +4 is tried as the province. If AsignarProvinciaDniB rejects it, or the
                    ' stored Provincia is not a known key, the row is read as the locality and the
                    ' province is looked for at +5. If +5 has a '<', numeroFilas moves back
                    ' instead, so +6 and +7 still reach the MRZ.
                    sobraFila = AsignarProvinciaDniB(arrOCRLimp(numeroFilas + 4))
                    If Not sobraFila OrElse Not Diccionarios.Provincias.ExisteClave(_DNI.Provincia) Then
                        _DNI.Localidad = ArreglarPosibleLetras(ArreglarInicioNombres(arrOCRLimp(numeroFilas + 4)))
                        If _DNI.Localidad = "" Then
                            ErrorConfianza = ErrorConfianza + 1
                        Else
                            _DNI.Localidad = QuitarAcentosLeidosOCR(_DNI.Localidad)
                        End If

                        If arrOCRLimp(numeroFilas + 5).IndexOf("<") >= 0 Then
                            numeroFilas = numeroFilas - 1
                        Else

                            sobraFila = AsignarProvinciaDniB(arrOCRLimp(numeroFilas + 5))
                            If Not sobraFila Then
                                ErrorConfianza = ErrorConfianza + 1
                            End If
                        End If
                    Else
                        If arrOCRLimp(numeroFilas + 5).IndexOf("<") >= 0 Then
                            numeroFilas = numeroFilas - 1
                        End If
                    End If


                    ' Row +7 is the name line when it lacks "ESP<" or is letters-only once '<' is
                    ' removed. Otherwise it is the second MRZ line, and the name line is read at
                    ' +8 only when that is the last index.
                    sobraFila = AsignarPrimeraLineaICAO_eDni(arrOCRLimp(numeroFilas + 6))
                    If Not sobraFila Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If
                    If arrOCRLimp(numeroFilas + 7).IndexOf("ESP<") < 0 Or EsCadenaSoloLetras(arrOCRLimp(numeroFilas + 7).Replace("<", "")) Then
                        sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(numeroFilas + 7))
                        If Not sobraFila Then
                            ErrorConfianza = ErrorConfianza + 1
                        End If
                    Else
                        sobraFila = AsignarSegundaLineaICaODniB(arrOCRLimp(numeroFilas + 7))
                        If Not sobraFila Then
                            ErrorConfianza = ErrorConfianza + 1
                        End If

                        If numeroFilas + 8 = arrOCRLimp.GetUpperBound(0) Then
                            sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(numeroFilas + 8))

                        End If
                    End If

                ElseIf arrOCRLimp.GetUpperBound(0) <= 6 Then
                    'Sino sobra nada SOLO 6 LINEAS
                    j = 0
                    ' Set once the address is taken, it keeps the next letters-only lines out of
                    ' birthplace, birth province and parents, so they go to the locality or on to
                    ' the province step. It is cleared when the province step runs.
                    Dim provinciaCont As Boolean = False
                    Do While j <= arrOCRLimp.GetUpperBound(0)
                        strcad = Trim(arrOCRLimp(j))

                        If (EsLineaSexo(strcad)) Then
                            lineadomiciliocont = True
                        End If

                        If (continuar = 0 And strcad.IndexOf("<") > 0) Then
                            continuar = 1
                            'lleva únicamente 1ºlinea icao
                            AsignarPrimeraLineaICAO_eDni(strcad)
                            lineadomiciliocont = True
                            ' At least two lines must follow, so j + 2 exists. j is advanced past
                            ' the lines consumed, and a non-zero continuar keeps a later '<' line
                            ' from restarting MRZ detection.
                            If arrOCRLimp.GetUpperBound(0) - j >= 2 AndAlso arrOCRLimp(j + 1).IndexOf("<") > 0 Then

                                AsignarSegundaLineaICaODniB(arrOCRLimp(j + 1))

                                If arrOCRLimp(j + 2).IndexOf("<") > 0 Then
                                    AsignarTerceraLineaICaODniB(arrOCRLimp(j + 2))
                                    j = j + 2
                                    continuar = 3
                                Else
                                    j = j + 1
                                    continuar = 2
                                End If
                            End If

                        End If

                        'Primera 2 lineas, (lugar y provincia de nacimiento)
                        If lineadomiciliocont = False Then
                            If EsCadenaSoloLetras(strcad) Then
                                If (j <= 1 AndAlso String.IsNullOrEmpty(_DNI.LugarNacimiento)) And provinciaCont = False Then
                                    _DNI.LugarNacimiento = strcad
                                    lineadomiciliocont = True
                                Else
                                    If (String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) And provinciaCont = False) Then
                                        _DNI.ProvinciaNacimiento = strcad
                                        lineadomiciliocont = True

                                    Else
                                        If (String.IsNullOrEmpty(_DNI.NombrePadres) And provinciaCont = False) Then
                                            AsignarPadres_eDniB(strcad)
                                            lineadomiciliocont = True
                                            'comprobron si era una sola palarra para tema de lugares con nombres muy cortos
                                            If strcad.Length <= 3 Then
                                                ' AsignarPadres_eDniB ignores strings of 3
                                                ' characters or fewer, so the call above stored
                                                ' nothing for such a line. Joining it with the next
                                                ' line, when that one looks like parents, is what
                                                ' fills NombrePadres here.
                                                If EsCadenaSoloLetrasConSeparadorPadres(arrOCRLimp(j + 1)) Then
                                                    AsignarPadres_eDniB(strcad + arrOCRLimp(j + 1))
                                                    j = j + 1
                                                End If
                                            End If
                                        Else
                                            'Antiguo DNI que solo den las 7 primeras filas tienen el Domicilio en una sola linea
                                            If String.IsNullOrEmpty(_DNI.Localidad) Then


                                                _DNI.Localidad = strcad
                                                lineadomiciliocont = True

                                                ' The locality may continue on the next row: when
                                                ' that row is letters-only, it is appended after a
                                                ' CR LF and skipped.
                                                If j < arrOCRLimp.GetUpperBound(0) Then
                                                    If EsCadenaSoloLetras(arrOCRLimp(j + 1)) Then
                                                        _DNI.Localidad = _DNI.Localidad + vbCrLf + arrOCRLimp(j + 1)
                                                        j = j + 1
                                                    End If
                                                End If

                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        End If

                        ' Every line of 3 characters or fewer is marked used here, whether or not
                        ' a step above assigned it, so it never becomes parents, address or
                        ' province.
                        If strcad.Length <= 3 Then
                            lineadomiciliocont = True
                        End If


                        If lineadomiciliocont = False Then
                            If String.IsNullOrEmpty(_DNI.NombrePadres) AndAlso EsCadenaSoloLetrasConSeparadorPadres(strcad) Then

                                AsignarPadres_eDniB(strcad)
                                lineadomiciliocont = True

                            End If
                        End If

                        If lineadomiciliocont = False Then
                            If String.IsNullOrEmpty(_DNI.Domicilio) Then
                                AsignarDomicio(strcad)
                                lineadomiciliocont = True

                                provinciaCont = True
                            End If
                        End If

                        If lineadomiciliocont = False Then
                            If String.IsNullOrEmpty(_DNI.Provincia) Then
                                AsignarProvinciaDniB(strcad)
                                lineadomiciliocont = True

                                provinciaCont = False
                            End If
                        End If

                        If lineadomiciliocont = False Then
                            lineasProvincia.Add(strcad)
                        End If


                        lineadomiciliocont = False
                        j = j + 1
                    Loop


                ElseIf arrOCRLimp.GetUpperBound(0) >= 8 Then
                    'Sino es el DNI ANTIGUO Y SI LAS 9
                    If EsCaraBLeidaenColumnas(arrOCRLimp) Then

                        'LUGAR DE NACIMIENTO
                        _DNI.LugarNacimiento = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(0), False)
                        If _DNI.LugarNacimiento = "" Then
                            ErrorConfianza = ErrorConfianza + 1
                        End If


                        'PROVINCIA DE NACIMIENTO
                        _DNI.ProvinciaNacimiento = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(1), False)
                        If _DNI.ProvinciaNacimiento = "" Then
                            ErrorConfianza = ErrorConfianza + 1
                        End If


                        'Buscamos el 1ºnombre
                        AsignarPadres_eDniB(arrOCRLimp(2))


                        AsignarDomicio(arrOCRLimp(3))


                        'LOCALIDAD
                        _DNI.Localidad = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(4), False)
                        If _DNI.Localidad = "" Then
                            ErrorConfianza = ErrorConfianza + 1
                        Else
                            _DNI.Localidad = QuitarAcentosLeidosOCR(_DNI.Localidad)
                        End If


                        sobraFila = AsignarProvinciaDniB(arrOCRLimp(5))
                        If Not sobraFila Then
                            ErrorConfianza = ErrorConfianza + 1
                        End If

                        sobraFila = AsignarPrimeraLineaICAO_eDni(arrOCRLimp(6))
                        If Not sobraFila Then
                            ErrorConfianza = ErrorConfianza + 1
                        End If


                        sobraFila = AsignarSegundaLineaICaODniB(arrOCRLimp(7))
                        If Not sobraFila Then
                            ErrorConfianza = ErrorConfianza + 1
                        End If


                        sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(8))
                        If Not sobraFila Then
                            'En caso de vacío ya se sumar en a proceso de comprobación de direcciones
                            ErrorConfianza = ErrorConfianza + 1
                        End If

                    Else
                        ' The loop first skips blank lines, sex lines and several patterns in the
                        ' top rows. It then queues lines under 4 characters for the province
                        ' fallback, takes the birthplace from the first three rows, and detects
                        ' the MRZ once. Finally it offers the line to birth province, parents,
                        ' locality, address and province, in that order.
                        j = 0
                        Do While j <= arrOCRLimp.GetUpperBound(0)
                            strcad = Trim(arrOCRLimp(j))

                            If strcad.Trim = "" Then
                                j = j + 1
                                Continue Do
                            End If

                            If EsLineaSexo(strcad) Then
                                j = j + 1
                                Continue Do
                            End If

                            ' Only for row 0 of arrays with 10 or more lines: a run of three
                            ' spaces makes it skipped.
                            If j = 0 AndAlso arrOCRLimp.Length >= 10 AndAlso strcad.Contains("   ") Then
                                j = j + 1
                                Continue Do
                            End If

                            ' Row 0 of an array with 11 or more lines is skipped when it fails
                            ' EsCadenaSoloLetrasNombresValidos, row 1 is letters-only and row 2
                            ' does not look like parents.
                            If j = 0 AndAlso arrOCRLimp.Length >= 11 AndAlso EsCadenaSoloLetrasNombresValidos(strcad) = False AndAlso EsCadenaSoloLetrasConSeparadorPadres(arrOCRLimp(2)) = False AndAlso EsCadenaSoloLetras(arrOCRLimp(1)) Then
                                j = j + 1
                                Continue Do
                            End If

                            ' Rows 1 and 2 containing "VNM" and not letters-only are skipped, only
                            ' in arrays of more than 10 lines.
                            If arrOCRLimp.Length > 10 AndAlso strcad.IndexOf("VNM") >= 0 AndAlso EsCadenaSoloLetras(strcad) = False AndAlso j > 0 AndAlso j <= 2 Then
                                j = j + 1
                                Continue Do
                            End If

                            ' These exact strings in the top two rows are skipped, as are
                            ' 4-character top rows whose first two characters fail
                            ' EsCadenaSoloLetras in arrays of 10 or more lines.
                            If j <= 1 AndAlso (strcad.StartsWith("EÍEW") OrElse strcad = "TÍTÍ" OrElse strcad = "AÑM ÑW") Then
                                j = j + 1
                                Continue Do
                            End If

                            If strcad.Length = 4 AndAlso j <= 1 AndAlso EsCadenaSoloLetras(strcad.Substring(0, 2)) = False AndAlso arrOCRLimp.Length >= 10 Then
                                j = j + 1
                                Continue Do
                            End If

                            ' VB binds AndAlso tighter than OrElse. So row 1 is skipped when it
                            ' fails the name check while row 2 is letters-only, or whenever row 2
                            ' is a known province key, in arrays of 10 or more lines.
                            If j = 1 AndAlso arrOCRLimp.Length >= 10 AndAlso (EsCadenaSoloLetrasNombresValidos(strcad) = False AndAlso EsCadenaSoloLetras(arrOCRLimp(2)) OrElse Diccionarios.Provincias.ExisteClave(arrOCRLimp(2))) Then
                                j = j + 1
                                Continue Do
                            End If


                            ' Same rule one row lower, for 11 or more lines. Row 2 is skipped when
                            ' row 3 has no '/', row 2 fails the name check and row 3 is
                            ' letters-only, or whenever row 3 is a province key.
                            If j = 2 AndAlso arrOCRLimp.Length >= 11 AndAlso (arrOCRLimp(3).Contains("/") = False AndAlso EsCadenaSoloLetrasNombresValidos(strcad) = False AndAlso EsCadenaSoloLetras(arrOCRLimp(3)) OrElse Diccionarios.Provincias.ExisteClave(arrOCRLimp(3))) Then
                                j = j + 1
                                Continue Do
                            End If


                            If lineadomiciliocont = False Then
                                ' Lines under 4 characters, except the listed strings, are queued
                                ' in lineasProvincia and skipped; the queue is used only if no
                                ' province is found.
                                If strcad.Length < 4 Then
                                    If strcad <> "JAN" AndAlso strcad <> "JAE" AndAlso strcad <> "JAN" AndAlso strcad <> "JKE" Then
                                        lineasProvincia.Add(strcad)
                                        j = j + 1
                                        Continue Do
                                    End If
                                End If
                            End If

                            ' Only rows 0 to 2 can supply the birthplace, and only while it is
                            ' empty. Marking the line used keeps it out of the later chain, though
                            ' the MRZ check below still sees it.
                            If j <= 2 AndAlso String.IsNullOrEmpty(_DNI.LugarNacimiento) AndAlso EsCadenaSoloLetras(ArreglarPosibleLetras(strcad)) Then
                                _DNI.LugarNacimiento = ArreglarPosibleLetras(strcad)
                                lineadomiciliocont = True
                            End If


                            If (continuar = 0 And strcad.IndexOf("<") > 0) Then
                                continuar = 1

                                'Primer Dni30 o normal
                                If NumeroLineasIcao_DNI(arrOCRLimp) = 4 AndAlso arrOCRLimp.GetUpperBound(0) - j >= 3 Then
                                    'Dni30

                                    '4º linea (cuando es lugar empieza y acaba en nueva linea)
                                    '5º y 6º linea
                                    lineadomiciliocont = True

                                    If strcad.Length >= 29 OrElse strcad.Length + arrOCRLimp(j + 1).Length > 35 Then
                                        AsignarPrimeraLineaICAO_eDni(strcad)
                                    Else
                                        'Quitamos espacio al final
                                        If arrOCRLimp(j + 1).Length < 29 Then
                                            strcad = arrOCRLimp(j + 1) + strcad
                                            AsignarPrimeraLineaICAO_eDni(strcad)
                                            j = j + 1
                                        End If
                                    End If

                                    If arrOCRLimp(j + 1).Length >= 29 Then
                                        AsignarSegundaLineaICaODniB(arrOCRLimp(j + 1))
                                    Else
                                        'Miramos si la de despues la suma

                                        If arrOCRLimp(j + 2).Length < 29 Then
                                            ' The joined second line is written back into the
                                            ' array, so the index arithmetic for the name line
                                            ' that follows still works.
                                            arrOCRLimp(j + 1) = arrOCRLimp(j + 2) + arrOCRLimp(j + 1)
                                            AsignarSegundaLineaICaODniB(arrOCRLimp(j + 1))
                                            j = j + 1
                                        End If
                                    End If

                                    If arrOCRLimp(j + 2).Length >= 29 Then
                                        AsignarTerceraLineaICaODniB(arrOCRLimp(j + 2))
                                        j = j + 2
                                    Else
                                        'Miramos si la de despues la suma
                                        If arrOCRLimp.GetUpperBound(0) - j >= 3 Then
                                            ' If the name line is short and a row follows it, that
                                            ' next row is put in front and j skips three rows.
                                            ' With no row after it, the name line is not read and
                                            ' j is not advanced.
                                            arrOCRLimp(j + 2) = arrOCRLimp(j + 3) + arrOCRLimp(j + 2)
                                            AsignarTerceraLineaICaODniB(arrOCRLimp(j + 2))
                                            j = j + 3
                                        End If

                                    End If


                                    ' A non-zero continuar keeps any later '<' line from being
                                    ' taken as a new first MRZ line.
                                    continuar = 2
                                Else
                                    'Busca las lineas icao
                                    AsignarPrimeraLineaICAO_eDni(strcad)

                                    lineadomiciliocont = True
                                    If arrOCRLimp.GetUpperBound(0) - j >= 2 AndAlso arrOCRLimp(j + 1).IndexOf("<") > 0 Then

                                        AsignarSegundaLineaICaODniB(arrOCRLimp(j + 1))

                                        If arrOCRLimp(j + 2).IndexOf("<") > 0 Then
                                            AsignarTerceraLineaICaODniB(arrOCRLimp(j + 2))
                                            j = j + 2
                                            continuar = 3
                                        Else
                                            j = j + 1
                                            continuar = 2
                                        End If
                                    End If

                                End If
                            End If
                            If lineadomiciliocont = False Then
                                ' VB evaluates AndAlso before OrElse. The line qualifies when it
                                ' is letters-only, or, on rows 1, 2 and 4, when it is letters-only
                                ' after ArreglarPosibleLetras. Qualifying lines fill, while empty,
                                ' birth province, then parents, then locality. The locality is
                                ' taken only once an address is stored and
                                ' EsCadenaBasuraConocidaLocalidad does not reject the line.
                                If EsCadenaSoloLetras(strcad) OrElse (j = 1 Or j = 4 Or j = 2) AndAlso EsCadenaSoloLetras(ArreglarPosibleLetras(strcad)) Then
                                    If (String.IsNullOrEmpty(_DNI.ProvinciaNacimiento)) Then
                                        _DNI.ProvinciaNacimiento = strcad
                                        lineadomiciliocont = True
                                    Else
                                        If (String.IsNullOrEmpty(_DNI.NombrePadres)) Then
                                            AsignarPadres_eDniB(strcad)
                                            lineadomiciliocont = True
                                            'comprobron si era una sola palarra para tema de lugares con nombres muy cortos
                                            If strcad.Length <= 3 Then
                                                ' Same join as in the short layout for a parents
                                                ' line of 3 characters or fewer.
                                                If EsCadenaSoloLetrasConSeparadorPadres(arrOCRLimp(j + 1)) Then
                                                    AsignarPadres_eDniB(strcad + arrOCRLimp(j + 1))
                                                    j = j + 1
                                                End If
                                            End If
                                        Else
                                            If (String.IsNullOrEmpty(_DNI.Localidad) AndAlso Not String.IsNullOrEmpty(_DNI.Domicilio)) Then
                                                If EsCadenaBasuraConocidaLocalidad(strcad) = False Then
                                                    _DNI.Localidad = strcad
                                                    lineadomiciliocont = True

                                                    ' With exactly 10 lines, the locality may span two
                                                    ' rows. The check needs a usable next row, a row
                                                    ' after it with no '<' but a space, and a next row
                                                    ' that is letters-only after
                                                    ' ArreglarInicioLocyProvincia. Then, if this row
                                                    ' passes EsCadenaDomicilio and the stored address
                                                    ' does not, this row goes in front of the address
                                                    ' and the locality is cleared; otherwise the next
                                                    ' row is appended to the locality.
                                                    If arrOCRLimp.GetUpperBound(0) = 9 Then
                                                        If Not EsCadenaBasuraConocidaLocalidad(arrOCRLimp(j + 1)) Then
                                                            If (j + 2 <= 9 AndAlso Not arrOCRLimp(j + 2).Contains("<") AndAlso arrOCRLimp(j + 2).Contains(" ") AndAlso EsCadenaSoloLetras(ArreglarInicioLocyProvincia(arrOCRLimp(j + 1)))) Then
                                                                If EsCadenaDomicilio(strcad, True) AndAlso Not EsCadenaDomicilio(_DNI.Domicilio, True) Then
                                                                    _DNI.Domicilio = (strcad + _DNI.Domicilio)
                                                                    _DNI.Localidad = ""
                                                                Else
                                                                    _DNI.Localidad = _DNI.Localidad + vbCrLf + arrOCRLimp(j + 1)
                                                                End If
                                                                j = j + 1
                                                            ElseIf (j + 2 <= 9 AndAlso Not arrOCRLimp(j + 2).Contains("<") AndAlso AsignarProvinciaDniB(arrOCRLimp(j + 2))) Then
                                                                _DNI.Localidad = _DNI.Localidad + vbCrLf + arrOCRLimp(j + 1)
                                                                j = j + 2
                                                            End If
                                                        Else
                                                            ' A next row rejected by
                                                            ' EsCadenaBasuraConocidaLocalidad is skipped.
                                                            j = j + 1

                                                        End If
                                                    ElseIf arrOCRLimp.GetUpperBound(0) >= 10 Then
                                                        'En un DNI30 cabe Localidad y Provincia pero sin estar la siguiente linea contaminada
                                                        If arrOCRLimp(j + 1).Length <= 3 OrElse EsCadenaBasuraConocidaLocalidad(arrOCRLimp(j + 1)) OrElse (arrOCRLimp(j + 1).Length <= 7 AndAlso EsCadenaSoloLetrasNombresValidos(arrOCRLimp(j + 1)) = False AndAlso Not arrOCRLimp(j + 2).IndexOf("<") >= 0) Then
                                                            'Obviamos la linea
                                                            j = j + 1
                                                        End If

                                                        ' For 11 or more lines, the next row is skipped
                                                        ' first when it is 3 characters or fewer, is known
                                                        ' locality debris, or is short, not a valid name and
                                                        ' not followed by a '<' row. Then the following row
                                                        ' is appended to the locality when it is
                                                        ' letters-only after ArreglarInicioLocyProvincia and
                                                        ' the row after it is not a province key or has a
                                                        ' space and no '<'.
                                                        If (j + 2 <= 10 AndAlso (Diccionarios.Provincias.ExisteClave(arrOCRLimp(j + 2)) = False OrElse (Not arrOCRLimp(j + 2).Contains("<") AndAlso arrOCRLimp(j + 2).Contains(" "))) AndAlso EsCadenaSoloLetras(ArreglarInicioLocyProvincia(arrOCRLimp(j + 1)))) Then
                                                            _DNI.Localidad = _DNI.Localidad + vbCrLf + ArreglarPosibleLetras(arrOCRLimp(j + 1))
                                                            j = j + 1
                                                        End If

                                                    End If


                                                Else
                                                    'la almohadilla que no pase de esta condición
                                                    lineadomiciliocont = True
                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                            If lineadomiciliocont = False Then
                                If String.IsNullOrEmpty(_DNI.NombrePadres) AndAlso EsCadenaSoloLetrasConSeparadorPadres(ArreglarPosibleLetras(strcad)) Then

                                    AsignarPadres_eDniB(strcad)
                                    lineadomiciliocont = True

                                End If
                            End If

                            If lineadomiciliocont = False Then
                                If String.IsNullOrEmpty(_DNI.Domicilio) Then
                                    AsignarDomicio(strcad)
                                    lineadomiciliocont = True

                                End If
                            End If

                            '(PRovincia)
                            If lineadomiciliocont = False Then
                                If String.IsNullOrEmpty(_DNI.Provincia) Then
                                    'CAso de Bilbao vizcaya, En el documento el nombre se confudne con la Provincia,
                                    If (String.IsNullOrEmpty(_DNI.NombrePadres) = False AndAlso EsCadenaSoloLetrasConSeparadorPadres(strcad)) AndAlso _DNI.NombrePadres.IndexOf("/", 0) < 0 Then
                                        _DNI.Provincia = _DNI.Localidad
                                        _DNI.Localidad = _DNI.NombrePadres
                                        AsignarPadres_eDniB(strcad)
                                    Else

                                        If AsignarProvinciaDniB(strcad) Then
                                            lineadomiciliocont = True

                                        End If

                                    End If
                                End If
                            End If

                            If lineadomiciliocont = False Then
                                lineasProvincia.Add(strcad)
                            End If


                            lineadomiciliocont = False
                            j = j + 1

                        Loop

                        ' Province fallback: each queued line that is letters-only and at least 3
                        ' characters long is offered in turn. Every accepted one overwrites
                        ' Provincia, so the last accepted line wins.
                        If String.IsNullOrEmpty(_DNI.Provincia) Then
                            For Each strcad In lineasProvincia

                                If (EsCadenaSoloLetras(strcad) And strcad.Length >= 3) Then

                                    AsignarProvinciaDniB(strcad)

                                End If
                            Next
                        End If
                    End If
                End If
            End If

            ' Applied whatever layout was used, including to values set earlier by other passes.
            If Not String.IsNullOrEmpty(_DNI.LugarNacimiento) Then
                _DNI.LugarNacimiento = ArreglarSilabas(ArreglarPosibleLetras(_DNI.LugarNacimiento))
            End If

            If Not String.IsNullOrEmpty(_DNI.Localidad) Then
                _DNI.Localidad = ArreglarSilabas(ArreglarPosibleLetras(_DNI.Localidad))
            End If

        Catch ex As Exception
        End Try

        Return resultado
    End Function

    ''' <summary>
    ''' Second pass for the back side. With MRZ lines at the top and at least 8 lines, rows 0 to 2
    ''' are read as the three MRZ lines and the last row as the locality. Otherwise the birthplace
    ''' is filled if still empty, and the last three rows are read from the bottom up as the name,
    ''' second and first MRZ lines.
    ''' </summary>
    Public Function ObtenerDatos_eDniB_Pasada2(ByVal arrOCRLimp() As String) As Resultado

        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto
        Dim ErrorConfianza As Integer = 0
        Dim sobraFila As Boolean = False
        Dim lineasProvincia As New Collection()

        Dim PosCarac As Integer = 0

        Try
            'Si no se han sacado los datos en la primera pasada miramos sino la 2 (son para DNI que el primer carácter llega mal piden token y luego salen bien y falso los DNI 30 de bueno aires sale bien
            If (arrOCRLimp(0).IndexOf("<") > 0 AndAlso arrOCRLimp(1).IndexOf("<") > 0) Then
                If arrOCRLimp.GetUpperBound(0) >= 7 Then

                    sobraFila = AsignarPrimeraLineaICAO_eDni(arrOCRLimp(0))
                    If Not sobraFila Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If

                    sobraFila = AsignarSegundaLineaICaODniB(arrOCRLimp(1))
                    If Not sobraFila Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If

                    sobraFila = AsignarTerceraLineaICaODniB(arrOCRLimp(2))
                    If Not sobraFila Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If
                    'LOCALIDAD
                    _DNI.Localidad = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(arrOCRLimp.GetUpperBound(0)), False)
                    If _DNI.Localidad = "" Then
                        ErrorConfianza = ErrorConfianza + 1
                    End If
                End If

            Else
                'Empezamos por buscar el LUGAR NACIMIENTO EN EL DNI
                If String.IsNullOrEmpty(_DNI.LugarNacimiento) Then
                    ' Row 0 is the birthplace unless it is shorter than 3 characters or
                    ' EsCadenaBasuraConocida matches it, in which case row 1 is used. With a
                    ' single row, row 1 does not exist and the Try ends the pass.
                    If arrOCRLimp(0).Length >= 3 Then
                        If EsCadenaBasuraConocida(arrOCRLimp(0)) = False Then
                            _DNI.LugarNacimiento = ArreglarPosibleLetras(arrOCRLimp(0))
                        Else
                            _DNI.LugarNacimiento = ArreglarPosibleLetras(arrOCRLimp(1))

                        End If
                    Else
                        _DNI.LugarNacimiento = ArreglarPosibleLetras(arrOCRLimp(1))

                    End If

                    'Quitamos espacios sobrantes en el lugar de nacimiento.
                    _DNI.LugarNacimiento = ArreglarSilabas(_DNI.LugarNacimiento)
                End If


                'Completamos el MRZ
                PosCarac = arrOCRLimp.GetUpperBound(0)

                'Asignamos la ultima linea
                AsignarTerceraLineaICaODniB(arrOCRLimp(PosCarac))
                ' PosCarac counts down from the last index. With only two rows, the first MRZ line
                ' would be at index -1, which throws after the other two lines are assigned, and
                ' the Try drops it.
                PosCarac = PosCarac - 1


                'Asignamos la SEGUNDA linea
                AsignarSegundaLineaICaODniB(arrOCRLimp(PosCarac))
                PosCarac = PosCarac - 1

                'Asignamos la PRIMERA linea
                AsignarPrimeraLineaICAO_eDni(arrOCRLimp(PosCarac))

            End If

        Catch ex As Exception
        End Try

        Return resultado
    End Function

    ''' <summary>
    ''' Finds the MRZ lines from the bottom: the first line upward with a '&lt;' after its first
    ''' character is the name line, the next is the second line and the next the first line, and the
    ''' loop stops after three. Within an iteration the blocks are checked in the order 2, 1, 0, so
    ''' a line that moves continuar forward cannot also satisfy the next state on the same line.
    ''' </summary>
    Public Function ObtenerDatos_eDniB_ICAO(ByVal arrOCRLimp() As String) As Resultado

        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto

        Dim continuar As Integer = 0
        Dim j As Integer = 0

        Try
            'SI HAY VARIAS LINEAS,LIMPIAMOS PRIMERO Las lineas icao
            j = arrOCRLimp.GetUpperBound(0)
            ' Lines without a '<' between MRZ lines are passed over, so the three lines need not
            ' be adjacent.
            Do While j >= 0 And continuar <> 3
                If (arrOCRLimp(j).IndexOf("<") > 0 And continuar = 2) Then

                    AsignarPrimeraLineaICAO_eDni(arrOCRLimp(j))
                    continuar = 3
                End If

                If (arrOCRLimp(j).IndexOf("<") > 0 And continuar = 1) Then

                    AsignarSegundaLineaICaODniB(arrOCRLimp(j))
                    continuar = 2
                End If

                If (arrOCRLimp(j).IndexOf("<") > 0 And continuar = 0) Then


                    AsignarTerceraLineaICaODniB(arrOCRLimp(j))
                    continuar = 1
                End If
                j = j - 1
            Loop
        Catch ex As Exception
        End Try

        Return resultado
    End Function

    Public Function ObtenerDatos_eDniB_LugarNacimiento(ByVal arrOCRLimp() As String) As Resultado

        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto
        Dim j As Integer = 0

        Try

            ' With one row, that row is the birthplace; with two, the second row is used.
            If arrOCRLimp.GetUpperBound(0) = 0 Then
                _DNI.LugarNacimiento = ArreglarPosibleLetras(arrOCRLimp(0))
            ElseIf arrOCRLimp.GetUpperBound(0) = 1 Then
                _DNI.LugarNacimiento = ArreglarPosibleLetras(arrOCRLimp(1))
            Else
                j = 1
                ' With three or more rows, the last one is tried first with leading debris
                ' stripped. If that leaves nothing, row 0 is used when row 1 is exactly 2
                ' characters long, otherwise row 1.
                _DNI.LugarNacimiento = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(arrOCRLimp.GetUpperBound(0)), False)
                If _DNI.LugarNacimiento = "" Then
                    'La primera si es de 2 carac es asaribe si no coge la último o 2ºfila (incluidoras si fuese de 3 lineas)
                    If arrOCRLimp(j).Length = 2 Then
                        _DNI.LugarNacimiento = ArreglarPosibleLetras(arrOCRLimp(0))
                    Else
                        _DNI.LugarNacimiento = ArreglarPosibleLetras(arrOCRLimp(1))

                    End If
                End If
            End If

            If String.IsNullOrEmpty(_DNI.LugarNacimiento) = False Then
                'Quitamos espacios sobrantes en el lugar de nacimiento.
                _DNI.LugarNacimiento = ArreglarSilabas(QuitarAcentosLeidosOCR(_DNI.LugarNacimiento))

                ' Normalizes hyphens: a leading "-" is dropped, each remaining one gets spaces
                ' around it, and one pass collapses double spaces. If the cleanup leaves
                ' "-ABC-DEF", the result is "ABC - DEF".
                If _DNI.LugarNacimiento.StartsWith("-") Then
                    _DNI.LugarNacimiento = _DNI.LugarNacimiento.Substring(1, _DNI.LugarNacimiento.Length - 1).Trim()
                End If
                _DNI.LugarNacimiento = _DNI.LugarNacimiento.Replace("-", " - ")
                _DNI.LugarNacimiento = _DNI.LugarNacimiento.Replace("  ", " ").Trim()
            End If

        Catch ex As Exception
        End Try

        Return resultado
    End Function

    ''' <summary>
    ''' Al pasarle la cadena asigna la fecha de nacimiento al objeto del DNI
    ''' </summary>
    ''' <param name="STRCAD">cadena con Fechas y marco advertencias descartadas(Para fechas)</param>
    ''' <returns></returns>
    Private Function AsignarFechaNac_eDniCaraA(ByVal strcad As String) As Boolean
        Dim resultado As Boolean = False
        Dim sCad As String = ""
        ' ObtenerFechas_eDniCarA gives an empty string when the line has no date, and only a
        ' non-empty result is stored and reported as True, which the front-side loop uses to mark
        ' the line used. An existing value is overwritten, so callers invoke this only while the
        ' field is empty.
        sCad = ObtenerFechas_eDniCarA(strcad)
        If sCad <> "" Then
            'Dni Normal
            _DNI.FechaNacimientoCaraA = sCad
            resultado = True
        End If

        Return resultado
    End Function

    ''' <summary>
    ''' Al pasarle la cadena asigna la fecha de caducidad al objeto del DNI
    ''' </summary>
    ''' <param name="STRCAD">cadena con Fechas y marco advertencias descartadas(Para fechas)</param>
    ''' <returns></returns>
    Private Function AsignarFechaCad_eDniCaraA(ByVal strcad As String) As Boolean
        Dim resultado As Boolean = False
        Dim sCad As String = ""
        ' Same rule for the expiry date. The front-side loop reaches it only when the birth step
        ' did not claim the line.
        sCad = ObtenerFechas_eDniCarA(strcad)
        If sCad <> "" Then
            'Dni Normal
            _DNI.FechaCaducidad = sCad

            resultado = True
        End If

        Return resultado
    End Function

    ''' <summary>
    ''' Al pasarle la cadena de nombres la asigna correctamente al objeto del DNI
    ''' </summary>
    ''' <param name="STRCAD">Cadena que contiene los nombres</param>
    ''' <returns>true o false si ha sido correcto o no</returns>
    Private Function AsignarPadres_eDniB(ByVal STRCAD As String) As Boolean
        Dim resultado As Boolean = False
        Dim cadenaPadres As String = ""
        ' Strings of 3 characters or fewer are ignored, which is why callers join a short parents
        ' line with the next one. The Boolean stays False on every path; callers here do not use
        ' it.
        If STRCAD.Length <= 3 Then
            Return resultado
        End If


        STRCAD = LimpiarTituloPadresSexoDniB(STRCAD)

        cadenaPadres = STRCAD
        ' Patterns between the two names are turned into " / ": " 1 " and " ¡" always, then, only
        ' if no '/' exists yet, " Í " and " Í", and last " I ". So "AAA I BBB" becomes "AAA /
        ' BBB", while a line already holding a '/' keeps any " I " untouched.
        cadenaPadres = cadenaPadres.Replace(" 1 ", " / ")
        cadenaPadres = cadenaPadres.Replace(" ¡", " / ")

        If cadenaPadres.Contains("/") = False Then
            cadenaPadres = cadenaPadres.Replace(" Í ", " / ")
            cadenaPadres = cadenaPadres.Replace(" Í", " /")
            If cadenaPadres.Contains("/") = False Then
                cadenaPadres = cadenaPadres.Replace(" I ", " / ")

            End If

        End If

        _DNI.NombrePadres = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(cadenaPadres))
        _DNI.NombrePadres = ArreglarSilabas(_DNI.NombrePadres)
        ' For eDNI30 documents, LimpiarNumeroFinalPadres_Dni30B runs last, after the letter,
        ' accent and syllable fixes.
        If _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI30 Then
            _DNI.NombrePadres = LimpiarNumeroFinalPadres_Dni30B(_DNI.NombrePadres)
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' asigna la provincia del DNI
    ''' </summary>
    ''' <param name="STRCAD">cadena con la provincia</param>
    ''' <returns></returns>
    Private Function AsignarProvinciaDniB(ByVal STRCAD As String) As Boolean
        Dim resultado As Boolean = False
        Dim cadenaProvincia As String = ""
        Dim i As Integer = 0

        STRCAD = STRCAD.Replace("<", "")

        ' After '<' is removed, everything after the last space is dropped, so "ABCDE 12" leaves
        ' "ABCDE". A remaining text whose last space is at index 1 is accepted as "A CORUÑA" when
        ' it starts with "A CORUÑ". With the last space at 4 or later, a final word rejected by
        ' EsCadenaSoloLetras is cut off too. A string with no space is used whole.
        Dim lastespaciocaracter As Integer = STRCAD.LastIndexOf(" ")
        If lastespaciocaracter >= 0 Then

            cadenaProvincia = STRCAD.Substring(0, lastespaciocaracter).Trim
            lastespaciocaracter = cadenaProvincia.LastIndexOf(" ")
            If lastespaciocaracter = 1 Then
                If cadenaProvincia.StartsWith("A CORUÑ") Then
                    _DNI.Provincia = "A CORUÑA"
                    Return True
                End If
            ElseIf lastespaciocaracter >= 4 Then
                If EsCadenaSoloLetras(cadenaProvincia.Substring(lastespaciocaracter, cadenaProvincia.Length - lastespaciocaracter)) = False Then
                    cadenaProvincia = STRCAD.Substring(0, lastespaciocaracter + 1).Trim
                End If
            End If
        Else
            cadenaProvincia = STRCAD.Trim()
        End If

        If cadenaProvincia.Length > 2 Then
            ' A letters-only result longer than 2 characters is stored through
            ' ArreglarInicioLocyProvincia and reported as True.
            If EsCadenaSoloLetras(cadenaProvincia) Then
                resultado = True
                _DNI.Provincia = ArreglarInicioLocyProvincia(cadenaProvincia)
            Else
                cadenaProvincia = ""

                ' Otherwise characters are copied one by one. Leading characters that are neither
                ' letters nor spaces are skipped until 2 have been kept; after that, the first
                ' such character, or an "Ó", ends the copy. "12ABC3" skips "1" and "2", keeps
                ' "ABC" and stops at "3". A result of 3 or more characters is stored, so Provincia
                ' is set exactly when True is returned.
                For i = 0 To STRCAD.Length - 1

                    If (Char.IsLetter(STRCAD, i) = False) OrElse (cadenaProvincia.Length >= 2 AndAlso STRCAD(i) = "Ó") Then
                        If STRCAD.Substring(i, 1) <> " " Then
                            If cadenaProvincia.Length >= 2 Then
                                Exit For
                            Else
                                Continue For
                            End If

                        End If

                    End If
                    cadenaProvincia = cadenaProvincia & STRCAD.Chars(i)
                Next

                If cadenaProvincia.Length > 2 Then
                    resultado = True
                    _DNI.Provincia = ArreglarInicioLocyProvincia(ArreglarPosibleLetras(cadenaProvincia))
                End If

            End If
        End If

        Return resultado
    End Function


    ''' <summary>
    ''' Parses the second MRZ line, whose standard layout is birth date (6), check digit, sex,
    ''' expiry date (6), check digit, nationality (3), optional data and a final check digit. The
    ''' position of the first '&lt;' after removing spaces selects which offsets are used, since a
    ''' misread line can be shorter or longer. It returns True only when the whole line could be
    ''' mapped; partial cases still write what they found.
    ''' </summary>
    Private Function AsignarSegundaLineaICaODniB(ByVal STRCAD As String) As Boolean
        Dim resultado As Boolean = False
        Dim lastespaciocaracter As Integer = 0
        If String.IsNullOrEmpty(STRCAD) Then
            Return resultado
        End If

        ' The raw line, with spaces, is kept in glProcesarMRZ.SegundaLineaMRZ. Once that holds a
        ' 30-character line, only another 30-character line replaces it; otherwise each call
        ' overwrites it, even with a shorter line.
        If String.IsNullOrEmpty(glProcesarMRZ.SegundaLineaMRZ) = False AndAlso glProcesarMRZ.SegundaLineaMRZ.Length = 30 Then
            'Sabemos que ya ha asignado una linea positiva y no vamos a cambiar solo si llega otra positiva
            If STRCAD.Length = 30 Then
                glProcesarMRZ.SegundaLineaMRZ = STRCAD
            End If

        Else
            glProcesarMRZ.SegundaLineaMRZ = STRCAD
        End If

        'Años columnas DNI 30 está en sitio diferente
        If STRCAD.StartsWith("1 ") Then
            lastespaciocaracter = STRCAD.IndexOf("<")
            If lastespaciocaracter = 19 Then
                STRCAD = STRCAD.Substring(1, STRCAD.Length - 1)
            End If
        End If

        STRCAD = STRCAD.Replace(" ", "")

        'OBtenemos la prosición de los marcadores para leerlos directamente
        lastespaciocaracter = STRCAD.IndexOf("<")

        ' Without any '<', nothing is parsed and False is returned; the raw line has already been
        ' stored.
        If lastespaciocaracter = -1 Then
            Return resultado
        End If

        Select Case lastespaciocaracter
            ' A first '<' at 18 is the standard layout: 0–5 birth date, 6 check digit, 7 sex, 8–13
            ' expiry, 14 check digit, 15–17 nationality, and the last character the final check
            ' digit.
            Case 18

                _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                resultado = True

            ' For a first '<' before 18, the position of "ESP" drives the offsets from here on,
            ' and the variable holds that position instead.
            Case Is < 18
                lastespaciocaracter = STRCAD.IndexOf("ESP")

                If lastespaciocaracter > 0 Then
                    _DNI.CodigoPaisOCRB = "ESP"
                End If

                ' "ESP" at 15 or later leaves the front fields at standard offsets. At 14, if
                ' index 6 is numeric it is the birth check digit and sex is at 7, with a numeric
                ' sex becoming "M". Otherwise index 6 is taken as the sex, and the expiry and its
                ' check digit are read one position to the left.
                If lastespaciocaracter >= 15 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))

                    _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                    _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))

                ElseIf lastespaciocaracter = 14 Then

                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))

                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))

                    If IsNumeric(_DNI.digitoControl2FecNacOCRB) Then
                        _DNI.SexoOCRB = ArreglarPosibleLetras(STRCAD.Substring(7, 1))

                        If IsNumeric(_DNI.SexoOCRB) Then
                            _DNI.SexoOCRB = "M"
                        End If

                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))

                    Else
                        _DNI.SexoOCRB = _DNI.digitoControl2FecNacOCRB
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(13, 1))
                    End If


                ElseIf lastespaciocaracter >= 8 Then

                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))


                    If IsNumeric(_DNI.digitoControl2FecNacOCRB) Then
                        _DNI.SexoOCRB = ArreglarPosibleLetras(STRCAD.Substring(7, 1))

                        If IsNumeric(_DNI.SexoOCRB) Then
                            _DNI.SexoOCRB = "M"
                        End If
                        '"SOLO UN NUMENRO MALE"
                    Else
                        _DNI.SexoOCRB = _DNI.digitoControl2FecNacOCRB

                    End If


                ElseIf lastespaciocaracter >= 6 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))

                ElseIf lastespaciocaracter = -1 AndAlso STRCAD.IndexOf("<") = 17 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))


                    If STRCAD.Substring(14, 1) = "E" Then

                        _DNI.CodigoPaisOCRB = ArreglarPosibleLetras(STRCAD.Substring(14, 3))
                        'El primer digito de control es el de la fecha

                    Else
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                    End If


                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                    resultado = True

                End If
            ' A first '<' at 19 or 20 shifts fields right. At 20, the birth date is read as 7
            ' characters and sex is fixed to "M", with expiry at 10–15 and nationality at 17–19.
            ' At 19, numeric characters at 7 and 8 give sex "M" and expiry at 9–14. A letter at 8
            ' gives a 7-character birth date with sex at 8, and a letter at 7 keeps standard
            ' offsets. Any other position returns False.
            Case 19 To 20
                '19 puede valer para 2 caso el mas habitual que la falta es el primer digito del numero de documento
                'en el nacimiento esta su caso
                If (lastespaciocaracter = 20) Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                    _DNI.SexoOCRB = "M"
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(10, 6))
                    _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(16, 1))


                    _DNI.CodigoPaisOCRB = STRCAD.Substring(17, 3)
                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                    resultado = True
                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))


                ElseIf (lastespaciocaracter = 19) Then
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
                        _DNI.SexoOCRB = STRCAD(8)
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(15, 1))

                        _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        resultado = True

                    ElseIf Char.IsLetter(STRCAD(7)) Then
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = STRCAD(7)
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

    ''' <summary>
    ''' Parses the name MRZ line, with surnames separated by '&lt;' and given names after
    ''' "&lt;&lt;", into the OCRB name fields. It then moves trailing words that EsArticulo accepts
    ''' from the first surname to the second and cleans all three with
    ''' ArreglarNombresyApellidosOCRB. It returns True for two-part surnames, for more than three
    ''' parts, or when a second surname is found in a line without "&lt;&lt;".
    ''' </summary>
    Private Function AsignarTerceraLineaICaODniB(ByVal STRCAD As String) As Boolean
        Dim resultado As Boolean = False
        Dim lastespaciocaracter As Integer = 0
        Dim cadena As String = ""

        If String.IsNullOrEmpty(STRCAD) Then
            Return resultado
        End If

        ' Same storage rule as the other MRZ lines, in glProcesarMRZ.TereceraLineaMRZ.
        If String.IsNullOrEmpty(glProcesarMRZ.TereceraLineaMRZ) = False AndAlso glProcesarMRZ.TereceraLineaMRZ.Length = 30 Then
            'Sabemos que ya ha asignado una linea positiva y no vamos a cambiar solo si llega otra positiva
            If STRCAD.Length = 30 Then
                glProcesarMRZ.TereceraLineaMRZ = STRCAD
            End If

        Else
            glProcesarMRZ.TereceraLineaMRZ = STRCAD
        End If

        'OBtenemos la prosición de los marcadores para leerlos directamente

        'para el caso de que e sla ultima linea
        lastespaciocaracter = STRCAD.IndexOf("<")

        If lastespaciocaracter = -1 Then
            Return resultado
        Else
            ' A line with more than 30 non-space characters whose second character is a space
            ' loses its first and last characters before spaces are removed.
            If STRCAD.Replace(" ", "").Length > 30 Then
                If STRCAD.Substring(1, 1) = " " Then
                    STRCAD = STRCAD.Substring(1, STRCAD.Length - 2).Trim()
                End If
            End If
        End If

        STRCAD = STRCAD.Replace(" ", "")

        'Comprobamos sino es la última cadena

        If STRCAD.EndsWith("<") = True Then
            _DNI.EstaNombreCompletoMRZ = True
        Else
            _DNI.EstaNombreCompletoMRZ = False
        End If

        ' Text from the first "<<" onward becomes the given name with '<' turned into spaces, so
        ' "<<AAA<BBB" gives "AAA BBB". The text before it is split on '<' into surname parts.
        lastespaciocaracter = STRCAD.IndexOf("<<")
        If lastespaciocaracter >= 0 Then
            cadena = STRCAD.Substring(lastespaciocaracter, STRCAD.Length - lastespaciocaracter)
            cadena = cadena.Replace("<", " ").Trim()
            _DNI.NombrePropioCaraOCRB = cadena

            Dim arrCadPase As String() = STRCAD.Substring(0, lastespaciocaracter).Split("<")

            ' Two parts give the first and second surname. With three, a middle part accepted by
            ' EsArticulo joins the second surname, otherwise it joins the first, and
            ' NombreApellidoPrimeroConfianza becomes 22 when the first part is not an article
            ' either. With one part, also from a line starting with "<<", only the first surname
            ' is written and the second keeps its earlier value.
            Select Case arrCadPase.Length
                Case 2  ' Caso Nombre(en algunos casos dos apellidos)
                    _DNI.NombreApellidoPrimeroOCRB = arrCadPase(0)
                    _DNI.NombreApellidoSegundoOCRB = arrCadPase(1)
                    resultado = True
                Case 3  'Caso Dos Apellidos  
                    _DNI.NombreApellidoSegundoOCRB = arrCadPase(2)
                    _DNI.NombreApellidoPrimeroOCRB = arrCadPase(0)
                    If EsArticulo(arrCadPase(1)) Then
                        _DNI.NombreApellidoSegundoOCRB = arrCadPase(1) + " " + arrCadPase(2)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = arrCadPase(0) + " " + arrCadPase(1)
                        If EsArticulo(arrCadPase(0)) = False Then
                            _DNI.NombreApellidoPrimeroConfianza = 22
                        End If
                    End If
                Case Is < 2  'Caso Nombre
                    _DNI.NombreApellidoPrimeroOCRB = arrCadPase(0)
                ' More than three parts: the last is the second surname. Only when part 1 is not
                ' an article and part 2 is, parts 1 to n-2 go in front of it; otherwise they are
                ' appended to the first surname. With parts P0, P1, P2, P3 where only P2 is an
                ' article, the result is "P0" and "P1 P2 P3".
                Case Is > 3
                    _DNI.NombreApellidoSegundoOCRB = arrCadPase(arrCadPase.GetUpperBound(0))
                    _DNI.NombreApellidoPrimeroOCRB = arrCadPase(0)
                    If EsArticulo(arrCadPase(1)) = False AndAlso EsArticulo(arrCadPase(2)) Then
                        For pp1 As Integer = arrCadPase.GetUpperBound(0) - 1 To 1 Step -1
                            _DNI.NombreApellidoSegundoOCRB = arrCadPase(pp1) & " " & _DNI.NombreApellidoSegundoOCRB
                        Next
                    Else
                        For pp2 As Integer = 1 To arrCadPase.GetUpperBound(0) - 1
                            _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & arrCadPase(pp2)
                        Next
                    End If
                    resultado = True
            End Select


        Else 'si no hay nombre lo ponemos simplemente en la primera columna
            ' Without "<<", the given name is left as it was. Parts are appended to the first
            ' surname up to and including the first one longer than 3 characters; the next part
            ' starts the second surname and the rest are appended to it. "AA<DE<CCCCC<DDDD<X"
            ' gives "AA DE CCCCC" and "DDDD X".
            Dim arrCadPase As String() = STRCAD.Split("<")
            _DNI.NombreApellidoPrimeroOCRB = arrCadPase(0)
            Dim posNom As Integer = 0
            For pp As Integer = 1 To arrCadPase.GetUpperBound(0)
                If posNom = 0 Then
                    If arrCadPase(pp).Length <= 3 Then
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & arrCadPase(pp)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & arrCadPase(pp)
                        posNom = 1
                    End If
                ElseIf posNom = 1 Then
                    _DNI.NombreApellidoSegundoOCRB = arrCadPase(pp)
                    resultado = True
                    posNom = 2
                Else
                    _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoSegundoOCRB & " " & arrCadPase(pp)
                End If
            Next

        End If

        ' When the first surname ends with a word of at most 3 characters that EsArticulo accepts,
        ' that word moves to the front of the second surname, and so does the word before it if
        ' also accepted. First "P0 X Y" with second "P1", where X and Y both pass, becomes "P0 "
        ' and "X Y P1" before the final cleanup.
        If (String.IsNullOrEmpty(_DNI.NombreApellidoSegundoOCRB) = False And String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroOCRB) = False) Then
            lastespaciocaracter = _DNI.NombreApellidoPrimeroOCRB.LastIndexOf(" ")
            If lastespaciocaracter > 0 Then
                If _DNI.NombreApellidoPrimeroOCRB.Length - lastespaciocaracter <= 4 Then
                    'EsCadena Solo Letras con espacios
                    Dim arrCadPase As String() = _DNI.NombreApellidoPrimeroOCRB.Split(" ")
                    If EsArticulo(arrCadPase(arrCadPase.GetUpperBound(0))) Then
                        'Asignamos los articulo  a la primera 
                        _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(lastespaciocaracter, _DNI.NombreApellidoPrimeroOCRB.Length - lastespaciocaracter).Trim + " " + _DNI.NombreApellidoSegundoOCRB
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, lastespaciocaracter).Trim
                        'Asignamos el penultimo SI ES UN ARTICULO
                        If arrCadPase.Length >= 3 Then
                            If EsArticulo(arrCadPase(arrCadPase.GetUpperBound(0) - 1)) Then
                                _DNI.NombreApellidoSegundoOCRB = arrCadPase(arrCadPase.GetUpperBound(0) - 1) + " " + _DNI.NombreApellidoSegundoOCRB
                                _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, _DNI.NombreApellidoPrimeroOCRB.Length - arrCadPase(arrCadPase.GetUpperBound(0) - 1).Length)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' All three are cleaned here even when this call did not change them, so values from
        ' earlier calls are cleaned again.
        _DNI.NombrePropioCaraOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombrePropioCaraOCRB)
        _DNI.NombreApellidoPrimeroOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoPrimeroOCRB)
        _DNI.NombreApellidoSegundoOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoSegundoOCRB)

        Return resultado
    End Function

    ''' <summary>
    ''' Overwrites Domicilio on every call with no check on the input, so the last row given to it
    ''' wins; the classification loops call it only while the address is empty.
    ''' </summary>
    Public Sub AsignarDomicio(ByVal scad As String)

        ' Accent fixes first, then ArreglarSilabas with trimming, then ArreglarCodigoVias, in that
        ' order.
        _DNI.Domicilio = QuitarAcentosLeidosOCR(scad)
        _DNI.Domicilio = ArreglarSilabas(_DNI.Domicilio).Trim
        _DNI.Domicilio = ArreglarCodigoVias(_DNI.Domicilio)

    End Sub

    Public Function EsCaraBLeidaenColumnas(ByVal arrLin() As String) As Boolean
        Dim resultado As Boolean
        ' True only for exactly 11 lines where row 6 passes EsLineaSexo and row 8 has a '<' after
        ' its first character. The bound test comes first and AndAlso short-circuits, so shorter
        ' arrays are never indexed past their end.
        If arrLin.GetUpperBound(0) = 10 AndAlso EsLineaSexo(arrLin(6)) = True AndAlso arrLin(8).IndexOf("<") > 0 Then
            resultado = True
        Else
            resultado = False
        End If

        Return resultado
    End Function

    ''' <summary>
    ''' al pasarle la primera linea icao asigna el numero de documento y el numero de soporte
    ''' </summary>
    ''' <param name="STRCAD">cadena de caracteres</param>
    ''' <returns>true si se ha podido obtener el numero de documento</returns>
    Private Function AsignarPrimeraLineaICAO_eDni(ByVal STRCAD As String) As Boolean
        ' Parses the first MRZ line. The last 10 non-filler characters give a check digit and a
        ' 9-character document number, and the characters from a chosen start give NumeroSoporte
        ' and its check digit.
        Dim resultado As Boolean = False
        Dim cadenaSinMarcas As String = ""

        If String.IsNullOrEmpty(STRCAD) Then
            Return resultado
        End If

        ' Same storage rule as the other MRZ lines, in glProcesarMRZ.PrimeraLineaMRZ.
        If String.IsNullOrEmpty(glProcesarMRZ.PrimeraLineaMRZ) = False AndAlso glProcesarMRZ.PrimeraLineaMRZ.Length = 30 Then
            'Sabemos que ya ha asignado una linea positiva y no vamos a cambiar solo si llega otra positiva
            If STRCAD.Length = 30 Then
                glProcesarMRZ.PrimeraLineaMRZ = STRCAD
            End If

        Else
            glProcesarMRZ.PrimeraLineaMRZ = STRCAD
        End If

        'Completamos con los datos del MRZ
        STRCAD = STRCAD.Replace(" ", "")

        cadenaSinMarcas = STRCAD
        cadenaSinMarcas = cadenaSinMarcas.Replace("<", "")

        ' With more than 10 characters left after removing '<', the last ten are split: the first
        ' becomes DigitoControl1NumDocOCRB, and NumerDocumentoOCRB is 8 characters through
        ' ArreglarPosibleNumero plus one through ArreglarPosibleLetras. DigitoControl1NumDocOCRB
        ' is overwritten again below when the line is longer than 15 characters.
        If cadenaSinMarcas.Length > 10 Then
            cadenaSinMarcas = Right(cadenaSinMarcas, 10)

            _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(Left(cadenaSinMarcas, 1))
            _DNI.NumerDocumentoOCRB = ArreglarPosibleNumero(cadenaSinMarcas.Substring(1, 8)) & ArreglarPosibleLetras(cadenaSinMarcas.Substring(9, 1))
            resultado = True
        End If



        ' Index 5 is where the document number starts in a 30-character line. Longer lines not
        ' starting with "I" drop their first character. Shorter ones look for the first "A" (eDNI)
        ' or "B" (eDNI30) and fall back to 4 when it is missing or past index 7. An eDNI line of
        ' 28 characters with its first "A" at 9 reads the support number from 4 to 12 and its
        ' check digit at 13.
        Dim posLetraControl1 As Integer = 5

        If STRCAD.Length > 15 Then


            If STRCAD.Length > 30 Then
                If STRCAD.StartsWith("I") = False Then
                    'El caso de guardiana azul que llega con un espacio inicial
                    STRCAD = STRCAD.Substring(1, STRCAD.Length - 1)
                End If
            ElseIf STRCAD.Length < 30 Then
                'Según el tipo de documento ponemos la Letra en una posición distinta
                If _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI Then
                    posLetraControl1 = STRCAD.IndexOf("A")
                ElseIf _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI30 Then
                    posLetraControl1 = STRCAD.IndexOf("B")
                End If

                If posLetraControl1 > 7 OrElse posLetraControl1 = -1 Then
                    posLetraControl1 = 4
                End If
            End If

            ' Needs posLetraControl1 + 10 characters. A 16-character line with the letter at 7 has
            ' no room for the check digit, and the exception reaches the calling method's Try.
            _DNI.NumeroSoporte = STRCAD.Substring(posLetraControl1, 9)

            _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(STRCAD.Substring(posLetraControl1 + 9, 1))

            ' Support-number fixes, only the first matching rule applies. "I<" becomes "IK" and
            ' any other '<' is removed, each followed by the character at index 13 of the line,
            ' counted from the line start rather than the chosen start. "1K" becomes "IK", and a
            ' leading "AIKH1" becomes "AIK10".
            If _DNI.NumeroSoporte.Contains("I<") Then
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("I<", "IK") & STRCAD.Substring(13, 1)
            ElseIf _DNI.NumeroSoporte.Contains("<") Then
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("<", "") & STRCAD.Substring(13, 1)

            ElseIf _DNI.NumeroSoporte.Contains("1K") Then
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("1K", "IK")
                'para el caso ESPAÑA
            ElseIf _DNI.NumeroSoporte.StartsWith("AIKH1") Then
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("AIKH1", "AIK10")

            End If
        End If

        Return resultado
    End Function

    ''' <summary>
    ''' Counts from the bottom the lines holding '&lt;' or "IDESP" and stops at 4, so the result is
    ''' 0 to 4. The long back-side layout compares it with 4 to decide whether MRZ lines may be
    ''' split across rows.
    ''' </summary>
    Public Function NumeroLineasIcao_DNI(ByVal pArrOCR() As String) As Integer
        Dim resultado As Integer = 0
        Dim j As Integer = 0
        Dim strcad As String = ""

        For j = pArrOCR.GetUpperBound(0) To 0 Step -1
            strcad = pArrOCR(j)
            If strcad.IndexOf("<") >= 0 OrElse strcad.IndexOf("IDESP") >= 0 Then
                resultado += 1
            End If
            If resultado >= 4 Then
                Exit For
            End If
        Next
        Return resultado
    End Function


    ''' <summary>
    ''' Asigna la fecha de caducidad del DNI30 a partir de la cadena leída
    ''' </summary>
    ''' <param name="strcad">Cadena con la fecha de caducidad</param>
    Private Function AsignarFechaCad_eDniCaraA30(ByVal strcad As String) As Boolean

        Dim resultado As Boolean = False
        Dim sCad0 As String = ""
        ' Spaces are removed, and lines under 8 characters return False.
        strcad = strcad.Replace(" ", "")
        If strcad.Length < 8 Then

            Return resultado
        End If

        ' The last 8 characters are tried first, so a date at the end of the line wins over other
        ' digits before it; only if they give none is the whole line searched.
        sCad0 = strcad.Substring(strcad.Length - 8, 8)
        sCad0 = ObtenerFechas_eDniCarA(sCad0)

        If sCad0 = "" Then
            'Lee la cadena sCad y coge las cadenas
            sCad0 = ObtenerFechas_eDniCarA(strcad)
        End If
        If sCad0 <> "" Then
            _DNI.FechaCaducidad = sCad0
        End If
        ' True for every line of 8 or more characters even when no date was found, so the caller
        ' marks such lines used; FechaCaducidad changes only when a date was found.
        resultado = True

        Return resultado
    End Function

End Class
