''' <summary>
''' Turns arrays of OCR text lines, read from the front and back of an identity card, into fields on
''' the _DNI object given to the constructor. Front-side routines scan the lines for names, sex,
''' dates, support number and document number. Back-side routines map line positions to address,
''' locality, province, birthplace, parents and the three MRZ lines that contain "&lt;".
''' ObtenerDatos_eDni30B classifies a back-side array and hands it to one layout routine, and all of
''' them share the private Asignar helpers, which also keep the raw MRZ lines in glProcesarMRZ.
''' Public routines return a Resultado that starts as Correcto; only ObtenerDatos_eDniA30 reports a
''' caught exception.
''' </summary>
Friend Class Class_eDNI30ObtenerDatos
    'Descripcion.Clase para extraer de un array OCR una lectura de eDnia30 o eDnib30. No se utiliza clase base porque en uno
    'es necesario buscar el domicilio y sus lineas y en el otro a veces no hay domcilio y lineas.

    Dim WithEvents _DNI As obmezaDocumentoIdentidad
    ''' <summary>
    ''' When True, the back-side layout routines reached from ObtenerDatos_eDni30B skip the address
    ''' line and leave _DNI.Domicilio untouched. The positions of the other lines do not change. The
    ''' constructor resets it to False.
    ''' </summary>
    Public Property NoleerDomicilio As Boolean

    ''' <summary>
    ''' The argument is declared Object but stored in the typed _DNI field, so it must convert to
    ''' obmezaDocumentoIdentidad at run time. Every method of the class writes its results into that
    ''' instance.
    ''' </summary>
    Public Sub New(DNI As Object)
        NoleerDomicilio = False
        Me._DNI = DNI
    End Sub

    ''' <summary>
    ''' Front-side name and date extraction. Each cleaned line is classified in turn. The line
    ''' accepted as the sex line anchors the names, which are read upward from it: given name just
    ''' above, surnames above that. Date lines fill birth and expiry, and other plausible lines are
    ''' queued in ListaStringsSinAsignar. After the loop the queue fills names still missing, then
    ''' leftover dates or the support number. Finally birth and expiry are swapped or cleared when
    ''' their order is impossible. A caught exception sets R to General with its message, and fields
    ''' already written stay on _DNI.
    ''' </summary>
    Public Function ObtenerDatos_eDniA30(arrOCRLimp() As String) As Resultado
        Dim R As New Resultado
        Dim scad As String = ""
        Dim sCadNormal As String = ""
        Dim sCadOCR As String = "" 'cadena crudada con todos los espacios
        Dim contador As Integer = 0
        ' Marks the current line as consumed (sex, date or noise) so that it is not queued as a
        ' name candidate. It is reset to False at the end of every pass.
        Dim lineaFechasYSexo As Boolean = False
        ' Stays True while no name has come from the sex-line lookup or the queue. It decides
        ' whether the queued strings may still set names after the loop.
        Dim usarStrings As Boolean = True
        ' Set when the sex line's index was stepped back by one to shift the surname lookups. The
        ' loop end then adds an extra step, so scanning still resumes just after the sex line.
        Dim procesarUnaLineaMenos As Boolean = False

        R.Codigo = EResultado.Correcto

        Dim i As Integer = 0

        ' A 1-based VB Collection of lines not recognised as sex, dates or noise, kept in
        ' top-to-bottom order. The code after the loop indexes it from 1.
        Dim ListaStringsSinAsignar As New Collection

        'Vamos a leer enbusca del nombre y apellidos que para ello estan las fechas y el sexo en la cara A del dni. Hay algo
        'basura antes 
        Try

            ' The array is replaced by its cleaned version before scanning, so every index below,
            ' including the lookups from i-1 to i-4, refers to the cleaned lines.
            arrOCRLimp = LimpiarArrayOCR_eDni30A(arrOCRLimp)

            While i <= arrOCRLimp.GetUpperBound(0)

                sCadNormal = Microsoft.VisualBasic.Trim(arrOCRLimp(i))
                ' Length tests use this space-free copy, so gaps the OCR put between characters
                ' are not counted.
                sCadOCR = sCadNormal.Replace(" ", "")

                ' A line with a single visible character is skipped and never queued.
                If sCadOCR.Length = 1 Then
                    lineaFechasYSexo = False
                    'agemos continue para no grabar los string de la ultima linea de la fecha de caducidad
                    i += 1
                    Continue While
                End If


                procesarUnaLineaMenos = False
                ' A short first line (under 5 characters) that is not a valid name is treated as
                ' leading noise and skipped.
                If i = 0 AndAlso sCadNormal.Length < 5 AndAlso Not EsCadenaSoloLetrasNombresValidos(sCadNormal) Then
                    lineaFechasYSexo = False
                    i += 1
                    Continue While

                End If


                ' Lines reading "ESP" or "ESF" are still accepted as the anchor for the name
                ' lookups, but they do not set the sex.
                If EsLineaSexo_eDniCaraA(sCadNormal) Then
                    lineaFechasYSexo = True
                    'Siempre es la misma palabra tiene un sexo asignado en la cara A que debemos comprobar siempre

                    If sCadNormal <> "ESP" AndAlso sCadNormal <> "ESF" Then 'Para cabeceras de pais algunos dnis dile cuadno termina el  reconocimido en vez de por "<" por *
                        ' Lookalike characters are mapped first, then up to two leading digits are
                        ' skipped to reach the letter. Example: "12 Ñ" becomes "12 M" and then
                        ' "12M"; its first two characters are numeric, so the character at index
                        ' 2, "M", is kept. "7P" becomes "7F", only its first character is numeric,
                        ' and "F" is kept.
                        _DNI.SexoCaraB = sCadNormal.Replace("Ñ", "M").Replace("H", "M").Replace("T1", "").Replace("P", "F").Replace("I", "M").Replace("TT", "M").Trim
                        _DNI.SexoCaraB = _DNI.SexoCaraB.Replace(" ", "")

                        If IsNumeric(_DNI.SexoCaraB.Substring(0, 2)) Then
                            _DNI.SexoCaraB = _DNI.SexoCaraB.Substring(2, 1)
                        ElseIf IsNumeric(_DNI.SexoCaraB.Substring(0, 1)) Then
                            _DNI.SexoCaraB = _DNI.SexoCaraB.Substring(1, 1)

                        Else
                            _DNI.SexoCaraB = _DNI.SexoCaraB.Substring(0, 1)
                        End If
                    End If

                    ' If the sex line is the last line, scanning stops. The lookups need i above
                    ' 2, so that lines i-1 to i-3 exist.
                    If i = arrOCRLimp.GetUpperBound(0) Then
                        'Hay que salir por que no tenemos nada después
                        Exit While
                    ElseIf i > 2 Then

                        ' A date just above the sex line (spaces turned into slashes for IsDate)
                        ' means the names sit one line higher. The given name comes from i-2, and
                        ' when i is above 3 the index steps back so the surname lookups read one
                        ' line further up. Example: a sex line at 6 with a date at 5 gives the
                        ' given name from 4; i becomes 5, so the second surname comes from 3 and
                        ' the first from 2. The two increments at the loop end then resume at 7.
                        If IsDate(arrOCRLimp(i - 1).Replace(" ", "/")) Then

                            scad = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(i - 2).Replace("0", "O"), False)
                            scad = ArreglarPosibleLetras(scad)
                            If scad <> "" Then
                                _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(scad)
                                If i > 3 Then
                                    i = i - 1
                                    procesarUnaLineaMenos = True
                                End If
                                usarStrings = False
                            End If
                        Else
                            ' With no date above, the given name is the line just above. For i
                            ' equal to 3 the letter correction runs before the noise stripping and
                            ' zeros are not turned into O; in every other case zeros become O
                            ' first.
                            If i = 3 Then
                                'para evitar confusiones con algunos apellidos
                                scad = ArreglarPosibleLetras(arrOCRLimp(i - 1))
                                scad = EsCadenaSoloLetrasconSuciedadAlInicio(scad, False)

                            Else
                                scad = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(i - 1).Replace("0", "O"), False)
                                scad = ArreglarPosibleLetras(scad)
                            End If

                            If scad <> "" Then
                                ' Cleaned values of one or two characters are rejected as given
                                ' names, except "PI" and "LI".
                                If scad.Length > 2 OrElse scad = "PI" OrElse scad = "LI" Then
                                    _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(scad)
                                    usarStrings = False
                                End If
                            End If
                        End If
                        'Estp es para ir recogiendo el penultimo y el anteultimos cuando analizamos la cara b se tienen que coger las ultimas lineas de la carab
                        scad = EsCadenaSoloLetrasconSuciedadAlInicio(ArreglarPosibleLetras(arrOCRLimp(i - 2)), False) ' para los nombre imaotantes
                        ' The second surname comes from i-2 and the first from i-3. The first
                        ' surname is skipped when line i-3 is purely numeric.
                        If scad <> "" Then
                            _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(scad)
                            usarStrings = False
                            scad = EsCadenaSoloLetrasconSuciedadAlInicio(ArreglarPosibleLetras(arrOCRLimp(i - 3)), False)
                            If scad <> "" Then

                                If Not IsNumeric(arrOCRLimp(i - 3)) Then
                                    _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(scad)
                                    usarStrings = False

                                    ' If the first surname fails the valid-name test, or line i-3
                                    ' is known garbage, line i-4 replaces it. This happens only
                                    ' when i is above 3 and the cleaned text is longer than 3
                                    ' characters; otherwise the i-3 value stays.
                                    If (Not EsCadenaSoloLetrasNombresValidos(_DNI.NombreApellidoPrimeroBis) OrElse EsCadenaBasuraConocida(arrOCRLimp(i - 3))) AndAlso i > 3 Then
                                        scad = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(i - 4), False)
                                        If scad <> "" AndAlso scad.Length > 3 Then
                                            _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(scad)
                                        End If

                                    End If
                                End If

                            End If
                        Else
                            ' With nothing at i - 2, both surnames move one line up, to i - 3 and
                            ' i - 4.
                            scad = EsCadenaSoloLetrasconSuciedadAlInicio(ArreglarPosibleLetras(arrOCRLimp(i - 3)), False)
                            If scad <> "" Then
                                _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(scad)
                                usarStrings = False
                                If (i > 3) Then
                                    scad = EsCadenaSoloLetrasconSuciedadAlInicio(ArreglarPosibleLetras(arrOCRLimp(i - 4)), False)
                                    If scad <> "" Then
                                        _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(scad)
                                    End If
                                End If
                            End If
                        End If

                        lineaFechasYSexo = True
                    End If

                End If
                ' Lines of fewer than 4 visible characters that are not letters-only are marked
                ' consumed. They are then neither tried as dates nor queued.
                If Not lineaFechasYSexo AndAlso sCadOCR.Length < 4 AndAlso Not EsCadenaSoloLetras(sCadNormal) Then
                    lineaFechasYSexo = True
                End If

                'Leemos las feechas de la cara A
                If Not lineaFechasYSexo AndAlso String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) AndAlso i > 1 AndAlso AsignarFechaNac_eDniCaraA(sCadNormal) Then
                    lineaFechasYSexo = True
                End If

                ' AsignarFechaCad_eDniCaraA30 also returns True when it finds only a support
                ' number, so such a line counts as consumed too.
                If Not lineaFechasYSexo AndAlso String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso i > 1 AndAlso AsignarFechaCad_eDniCaraA30(sCadNormal) Then
                    lineaFechasYSexo = True
                End If


                ' Remaining lines are queued only if they have more than 2 visible characters, are
                ' not consonant-only, do not contain "IDESP" and do not end in "ESP" or "ESF".
                If Not lineaFechasYSexo AndAlso sCadNormal.Replace(" ", "").Length > 2 AndAlso Not EsCadenaSoloLetrasConsonantes(sCadNormal) AndAlso sCadNormal.IndexOf("IDESP") < 0 AndAlso Not sCadNormal.EndsWith("ESP") AndAlso Not sCadNormal.EndsWith("ESF") Then
                    ListaStringsSinAsignar.Add(sCadNormal)
                End If

                lineaFechasYSexo = False


                'Para saltar una linea despues de analizar esta
                i = i + 1
                If procesarUnaLineaMenos Then
                    i = i + 1
                End If


            End While

            'Grabamos los datos que intuimos en caso de que no hayamos grabado nada 

            ''-------- debemos grabar los posibles nombres y apellidos que han quedado dentro de una linea pues pueden estar bien
            If ListaStringsSinAsignar.Count >= 4 And (usarStrings Or String.IsNullOrEmpty(_DNI.NombrePropioBis)) Then


                ' With four or more queued lines and names still open, items 2 to 4 are tried
                ' first as first surname, second surname and given name, and item 1 is treated as
                ' noise. Unless _DNI.FechaNacimiento is already set, item 4 is refused when it has
                ' 7 or 8 visible characters or is not letters-only. This keeps a date string from
                ' being taken as a name.
                If EsCadenaSoloLetrasNombresValidos(ListaStringsSinAsignar(2)) AndAlso EsCadenaSoloLetrasNombresValidos(ListaStringsSinAsignar(3)) AndAlso EsCadenaSoloLetrasNombresValidos(ArreglarPosibleLetras(ListaStringsSinAsignar(4))) AndAlso Not EsCadenaBasuraConocida(ListaStringsSinAsignar(4)) Then
                    If Not String.IsNullOrEmpty(_DNI.FechaNacimiento) OrElse (ListaStringsSinAsignar(4).replace(" ", "").Length <> 8 AndAlso ListaStringsSinAsignar(4).replace(" ", "").Length <> 7 AndAlso EsCadenaCorrectaSoloLetras(ListaStringsSinAsignar(4))) Then
                        _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(ListaStringsSinAsignar(2)))
                        _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(ListaStringsSinAsignar(3)))
                        _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(ListaStringsSinAsignar(4))
                        ' Removing index 1 four times drops the first four entries, item 1
                        ' included, so the leftover pass sees only what follows. The GoTo then
                        ' skips the attempt with items 1 to 3.
                        ListaStringsSinAsignar.Remove(1)
                        ListaStringsSinAsignar.Remove(1)
                        ListaStringsSinAsignar.Remove(1)
                        ListaStringsSinAsignar.Remove(1)
                        usarStrings = False
                        GoTo SeguirAunqueExistaNombre
                    End If

                End If

                ' Otherwise items 1 to 3 are tried in the same roles. Zeros in item 3 are read as
                ' O for the test only, and those three entries are removed.
                If EsCadenaSoloLetrasNombresValidos(ListaStringsSinAsignar(1)) AndAlso EsCadenaSoloLetrasNombresValidos(ListaStringsSinAsignar(2)) AndAlso EsCadenaSoloLetrasNombresValidos(ListaStringsSinAsignar(3).Replace("0", "O")) Then
                    _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(ListaStringsSinAsignar(1)))
                    _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(ListaStringsSinAsignar(2)))
                    _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(ListaStringsSinAsignar(3))
                    ListaStringsSinAsignar.Remove(1)
                    ListaStringsSinAsignar.Remove(1)
                    ListaStringsSinAsignar.Remove(1)
                    usarStrings = False


                End If

            ElseIf ListaStringsSinAsignar.Count >= 3 Then

                ' This branch is also reached with four or more items when names are already set
                ' and usarStrings is False. Items 1 to 3 overwrite all three names, but only when
                ' at least one of them is still empty.
                If EsCadenaSoloLetrasNombresValidos(ListaStringsSinAsignar(1)) AndAlso EsCadenaSoloLetrasNombresValidos(ListaStringsSinAsignar(2)) AndAlso EsCadenaSoloLetrasNombresValidos(ListaStringsSinAsignar(3)) Then
                    If String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroBis) OrElse String.IsNullOrEmpty(_DNI.NombreApellidoSegundoBis) OrElse String.IsNullOrEmpty(_DNI.NombrePropioBis) Then
                        _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(ListaStringsSinAsignar(1)))
                        _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(ListaStringsSinAsignar(2)))
                        _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(ListaStringsSinAsignar(3))
                        ListaStringsSinAsignar.Remove(1)
                        ListaStringsSinAsignar.Remove(1)
                        ListaStringsSinAsignar.Remove(1)
                        usarStrings = False
                    End If

                End If

            End If
SeguirAunqueExistaNombre:
            ' Leftover pass over the queue. While usarStrings is True, the first valid-name entry
            ' becomes the first surname and no other branch is tried; contador stays 0, so only
            ' the flag ends this. After that, entries fill the second surname, then the given
            ' name. Longer entries are then tried as dates, and 9-character entries as the support
            ' number. Each entry lands in at most one branch.
            For Each s As String In ListaStringsSinAsignar
                sCadNormal = s
                If usarStrings Then
                    If EsCadenaSoloLetrasNombresValidos(ArreglarPosibleLetras(sCadNormal)) Then
                        If contador = 0 Then
                            _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(sCadNormal))
                            lineaFechasYSexo = True
                            usarStrings = False
                        End If
                    Else
                        scad = EsCadenaSoloLetrasconSuciedadAlInicio(sCadNormal, False)
                        ' An entry that fails the valid-name test is retried after stripping
                        ' leading noise, but only while no first surname exists.
                        If scad.Length > 2 AndAlso EsCadenaSoloLetrasNombresValidos(scad) AndAlso String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroBis) Then
                            _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(sCadNormal))
                            lineaFechasYSexo = True
                            usarStrings = False
                        End If
                    End If

                ElseIf sCadNormal.Length > 2 AndAlso String.IsNullOrEmpty(_DNI.NombreApellidoSegundoBis) AndAlso EsCadenaSoloLetrasNombresValidos(ArreglarPosibleLetras(sCadNormal)) Then
                    _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(sCadNormal))
                ElseIf sCadNormal.Length > 2 AndAlso String.IsNullOrEmpty(_DNI.NombrePropioBis) AndAlso EsCadenaSoloLetrasNombresValidos(ArreglarPosibleLetras(sCadNormal)) Then
                    ' A given-name candidate equal to either surname is ignored. One that starts
                    ' with a digit followed by a space is accepted directly. Any other candidate
                    ' needs more than 2 characters after its leading noise is stripped.
                    If sCadNormal <> _DNI.NombreApellidoPrimeroBis AndAlso sCadNormal <> _DNI.NombreApellidoSegundoBis Then
                        If IsNumeric(sCadNormal.Substring(0, 1)) AndAlso sCadNormal.Substring(1, 1) = " " Then
                            _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(sCadNormal))
                        Else
                            scad = EsCadenaSoloLetrasconSuciedadAlInicio(sCadNormal, False)
                            If scad.Length > 2 AndAlso EsCadenaSoloLetrasNombresValidos(scad) Then
                                _DNI.NombrePropioBis = ArreglarNombresyApellidosOCRB(ArreglarInicioNombres(sCadNormal))
                            End If
                        End If

                    End If

                ElseIf sCadNormal.Length > 7 AndAlso sCadNormal.Length <> 9 AndAlso ArreglarNombresyApellidosOCRB(sCadNormal) <> _DNI.NombreApellidoSegundoBis AndAlso ArreglarNombresyApellidosOCRB(sCadNormal) <> _DNI.NombrePropioBis AndAlso ArreglarNombresyApellidosOCRB(sCadNormal) <> _DNI.NombreApellidoPrimeroBis Then

                    ' Entries longer than 7 characters, not exactly 9, and not equal to any name
                    ' after normalisation are tried as dates.
                    scad = ObtenerFechas_eDniCarA(sCadNormal)

                    If scad <> "" AndAlso IsDate(DarFormatoFeccha(scad, True)) Then

                        ' A valid date fills the expiry first, when the expiry is empty or does
                        ' not parse. Otherwise it fills the birth date when that is empty or does
                        ' not parse. It also replaces a birth date of 8 or more characters with
                        ' "00" at positions 4 to 5, or a digit above 2 at position 4.
                        If String.IsNullOrEmpty(_DNI.FechaCaducidad) OrElse (Not String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso Not IsDate(DarFormatoFeccha(_DNI.FechaCaducidad, True))) Then
                            _DNI.FechaCaducidad = scad
                        ElseIf String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) OrElse (Not String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) AndAlso Not IsDate(DarFormatoFeccha(_DNI.FechaNacimientoCaraA, True)) OrElse (_DNI.FechaNacimientoCaraA.Length > 7 AndAlso (_DNI.FechaNacimientoCaraA.Substring(4, 2) = "00" OrElse Int(_DNI.FechaNacimientoCaraA.Substring(4, 1)) > 2))) Then
                            _DNI.FechaNacimientoCaraA = scad
                        End If
                    End If

                ElseIf sCadNormal.Length = 9 AndAlso String.IsNullOrEmpty(_DNI.NumeroSoporteCaraA) AndAlso EsCadenaNumeroSoportePorFormato(sCadNormal) Then
                    ' A 9-character entry in support-number format fills NumeroSoporteCaraA while
                    ' that is still empty.
                    _DNI.NumeroSoporteCaraA = sCadNormal
                End If


            Next

            ' With no expiry found, a birth date that parses to a day after today is moved to the
            ' expiry, because DateDiff from it to today is negative.
            If String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso Not String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) Then

                Dim dbFecha As Date

                If DateTime.TryParse(DarFormatoFeccha(_DNI.FechaNacimientoCaraA, True), dbFecha) AndAlso DateDiff(DateInterval.Day, dbFecha, Date.Today) < 0 Then
                    _DNI.FechaCaducidad = _DNI.FechaNacimientoCaraA
                    _DNI.FechaNacimientoCaraA = ""
                End If
            End If

            ' When the birth year is later than the expiry year, the two are checked against
            ' today. If both years are after the current year, the birth date is cleared.
            ' Otherwise the two are swapped and FechaNacimientoConfianza is set to 75. Example: a
            ' birth value ten years ahead and an expiry thirty years back are swapped.
            If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso Not String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) Then

                Dim cfnac As String = DarFormatoFeccha(_DNI.FechaNacimientoCaraA, True)
                Dim db1, db2 As DateTime
                Dim cfCad As String = DarFormatoFeccha(_DNI.FechaCaducidad, True)

                If DateTime.TryParse(cfnac, db1) AndAlso DateTime.TryParse(cfCad, db2) AndAlso DateDiff(DateInterval.Year, db1, db2) < 0 Then
                    'Miramos cuantos años han pasado desde la fehcha mas pequeña
                    If DateDiff(DateInterval.Year, db1, Date.Today) < 0 AndAlso DateDiff(DateInterval.Year, db2, Date.Today) < 0 Then
                        _DNI.FechaNacimientoCaraA = ""
                    Else
                        'las fehcas estan al revés
                        Dim sFechaCad As String = _DNI.FechaCaducidad
                        _DNI.FechaCaducidad = _DNI.FechaNacimientoCaraA
                        _DNI.FechaNacimientoCaraA = sFechaCad
                        _DNI.FechaNacimientoConfianza = 75

                    End If
                End If
            End If

        Catch ex As Exception
            ' This is the only method that reports failures. R.Texto carries the exception
            ' message, and fields already set on _DNI are kept.
            R.Codigo = EResultado.General
            R.Texto = ex.Message
        End Try

        Return R


    End Function


    ''' <summary>
    ''' Reads the document number from the bottom up: the lowest line with at least 7 visible
    ''' characters is taken, and the scan stops there. Up to 9 visible characters are stored as they
    ''' are. Longer lines are cut to 9: an ending of "/X" gets "A" added, a space at index 1 drops
    ''' the first two characters, and a 10-character line ending in "11" or "!!" keeps 8 and gets
    ''' "W" added. Exceptions are discarded and R stays Correcto.
    ''' </summary>
    Public Function ObtenerDatos_eDniA_Numero(arrOCRLimp() As String) As Resultado
        Dim R As New Resultado
        Dim scad As String = ""
        Dim sCadNormal As String = ""
        Dim sCadOCR As String = "" 'cadena crudada con todos los espacios
        R.Codigo = EResultado.Correcto
        Dim lineaFechasYSexo As Boolean = False
        Dim Ultimalinea As Integer = arrOCRLimp.GetUpperBound(0)
        Dim ListaCadenas As New Microsoft.VisualBasic.Collection
        Try

            ' A single blank line returns at once. A blank last line in a longer array is simply
            ' passed over by the scan.
            If String.IsNullOrEmpty(arrOCRLimp(Ultimalinea).Replace(" ", "").Replace(vbLf, "").Trim) Then
                If arrOCRLimp.GetUpperBound(0) = 0 Then
                    Return R
                End If
            End If
            'buscamos de abajo hacia arriba para que lea siempre el último número que se lleganto

            While Ultimalinea >= 0
                sCadNormal = arrOCRLimp(Ultimalinea).Replace(vbLf, "").Trim
                sCadOCR = sCadNormal.Replace(" ", "")
                If lineaFechasYSexo = False AndAlso sCadOCR.Length >= 7 Then
                    Dim indice As Integer = sCadNormal.IndexOf(" ")

                    If sCadOCR.Length <= 9 Then
                        'quiere decir que al número se le ha colado la X delante
                        _DNI.NumerDocumentoCaraA = sCadOCR
                    Else
                        If sCadNormal.EndsWith("/X") Then
                            sCadNormal = Microsoft.VisualBasic.Trim((sCadNormal.Substring(0, 9))) + "A"
                        ElseIf indice = 1 Then
                            ' Example: "X 123456789Z" has its space at index 1, so characters 2 to
                            ' 10 give "123456789".
                            sCadNormal = Microsoft.VisualBasic.Trim((sCadNormal.Substring(2, 9)))
                        Else
                            If sCadOCR.Length = 10 AndAlso (sCadOCR.EndsWith("11") OrElse sCadOCR.EndsWith("!!")) Then
                                ' Example: "1234567811" keeps "12345678" and becomes "12345678W".
                                sCadNormal = Microsoft.VisualBasic.Trim((sCadOCR.Substring(0, 8))) + "W"
                            Else
                                sCadNormal = Microsoft.VisualBasic.Trim((sCadOCR.Substring(0, 9)))
                            End If

                        End If
                        _DNI.NumerDocumentoCaraA = sCadNormal
                    End If

                    lineaFechasYSexo = True

                    Exit While
                ElseIf lineaFechasYSexo = False AndAlso sCadNormal.Replace(" ", "").Length > 2 Then
                    ' Only lines of 3 to 6 visible characters reach this branch, because longer
                    ' ones end the scan. They are collected in bottom-up order.
                    ListaCadenas.Add(sCadNormal)
                End If
                lineaFechasYSexo = False
                Ultimalinea -= 1
            End While
            'La cadena de la que leemos el número está almacenada sin espacios en scad. Si el numero se ha leido mal.
            'Yo busco en la cadena que me he guardado en la colección  y otemdo la cadena antes d e ue se  incie el numero. 
            'pues en algunos casos lee "X" " 1" delante del numero. Y como son cadenas igual de válidas no se dan cuenta si se lee más de un número
            If String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then
                For Each s As String In ListaCadenas
                    sCadNormal = s
                    scad = sCadNormal.Replace(" ", "")

                    If scad.Length = 8 Or scad.Length = 7 Then
                        If IsNumeric(scad) Then
                            _DNI.NumerDocumentoCaraA = scad
                        ElseIf Char.IsLetter(scad, scad.Length - 1) Then
                            scad = scad.Substring(0, scad.Length - 1)
                            scad = scad.Replace("D", "0").Replace("S", "5").Replace("Q", "0").Replace("Z", "2").Replace("B", "8").Replace("O", "0")
                            scad = scad + Microsoft.VisualBasic.Trim(sCadNormal)(sCadNormal.Length - 1)
                            _DNI.NumerDocumentoCaraA = scad
                        End If


                    ElseIf scad.Length > 8 And scad.Length < 11 Then
                        scad = Right(scad, 9)
                        If IsNumeric(scad) Then
                            _DNI.NumerDocumentoCaraA = scad
                        ElseIf Char.IsLetter(scad, 8) Then
                            scad = scad.Substring(0, 8)
                            scad = ArreglarPosibleNumero(scad)
                            If IsNumeric(scad) Then
                                scad = scad + Microsoft.VisualBasic.Trim(sCadNormal)(sCadNormal.Length - 1)
                                _DNI.NumerDocumentoCaraA = scad
                            End If


                        End If
                    End If
                Next

            End If
            If Not String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then
                ' After trimming, any "?" left in the number is read as "2".
                _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoCaraA.Trim.Replace("?", "2")
            End If
        Catch ex As Exception

        End Try


        Return R
    End Function


    ''' <summary>
    ''' Finds the three MRZ lines from the bottom. Each line with "&lt;" at an index above 0
    ''' advances one stage: the lowest is parsed as the names line, the next up as the dates line,
    ''' and the next as the number line. Scanning stops after the third, and exceptions are
    ''' discarded.
    ''' </summary>
    Public Function ObtenerDatos_eDniB_ICAO(arrOCRLimp() As String) As Resultado
        Dim R As New Resultado
        R.Codigo = EResultado.Correcto


        Dim l As Integer = 0
        Dim contador As Integer = 0

        Try

            l = arrOCRLimp.GetUpperBound(0)

            While l >= 0 And contador <> 3
                ' Puede que en lugar de entrar con la linea icao aparezca &< y se clase con el nombre o el domicilio
                If arrOCRLimp(l).IndexOf("<") > 0 And contador = 2 Then
                    'asiganos la primera linea ICaO
                    AsignarPrimeraLineaICAO_eDni(arrOCRLimp(l))
                    contador = 3
                End If
                If arrOCRLimp(l).IndexOf("<") > 0 And contador = 1 Then
                    AsignarSegundaLineaICaODniB(arrOCRLimp(l))
                    contador = 2
                End If
                ' Stage 0 is checked last, so the counter change it makes is seen only on the next
                ' line. Checked first, the same line would also pass the contador = 1 and contador
                ' = 2 tests.
                If arrOCRLimp(l).IndexOf("<") > 0 And contador = 0 Then
                    AsignarTerceraLineaICaODniB(arrOCRLimp(l))
                    contador = 1
                End If


                l = l - 1
            End While

        Catch ex As Exception

        End Try

        Return R
    End Function


    ''' <summary>
    ''' Tries three places for an 8-character date in the space-free line, keeping the first one
    ''' that IsDate accepts after DarFormatoFeccha. The first is the first 8 characters. Failing
    ''' that, an all-digit line uses the 8 characters from where the first space was; any other line
    ''' of at most 14 characters uses the last 8. Lines under 8 visible characters return False.
    ''' </summary>
    Private Function AsignarFechaNac_eDniCaraA(strcad As String) As Boolean
        Dim aux As String = String.Empty
        Dim fecha As String = String.Empty
        Dim scadOrg As String = strcad
        strcad = strcad.Replace(" ", "")
        If strcad.Length < 8 Then Return False


        fecha = ArreglarPosibleNumero(strcad.Substring(0, 8))
        aux = DarFormatoFeccha(fecha, True)
        If IsDate(aux) Then
            _DNI.FechaNacimientoCaraA = fecha
            Return True
        ElseIf IsNumeric(strcad) Then

            ' The index of the first space in the original text equals the index, in the
            ' space-free text, of the character after it, since nothing before it was removed.
            ' Example: "9876 12345678" has its space at 4 and yields "12345678" from
            ' "987612345678".
            Dim indice As Integer = scadOrg.IndexOf(" ")

            If indice > 0 Then
                If strcad.Length - indice >= 8 Then
                    fecha = strcad.Substring(indice, 8)
                    aux = DarFormatoFeccha(fecha, True)
                    If IsDate(aux) Then
                        _DNI.FechaNacimientoCaraA = fecha
                        Return True
                    End If
                End If

            End If
        ElseIf strcad.Length <= 14 Then
            fecha = ArreglarPosibleNumero(strcad.Substring(strcad.Length - 8, 8))
            aux = DarFormatoFeccha(fecha, True)
            If IsDate(aux) Then
                _DNI.FechaNacimientoCaraA = fecha
                Return True
            Else
                Return False

            End If
        End If

        Return False
    End Function


#Region " ********************************* Rutinas *********************************"

    Private Function AsignarPadres_eDniB(STRCAD As String) As Boolean

        Dim res As Boolean = False
        Dim aux As String = ""

        If STRCAD.Length <= 3 Then
            Return res
        End If

        STRCAD = ModFuncionesCadenas.LimpiarTituloPadresSexoDniB(STRCAD)
        aux = STRCAD

        aux = aux.Replace(" 1 ", " / ")
        aux = aux.Replace(" ¡", " / ")
        If Not aux.Contains("/") Then
            aux = aux.Replace(" Í ", " / ")
            aux = aux.Replace(" Í", " /")
            If Not aux.Contains("/") Then
                aux = aux.Replace(" I ", " / ")
            End If

        End If

        _DNI.NombrePadres = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(aux))
        _DNI.NombrePadres = ArreglarSilabas(_DNI.NombrePadres)
        _DNI.NombrePadres = ModFuncionesCadenas.LimpiarNumeroFinalPadres_Dni30B(_DNI.NombrePadres)


        Return res

    End Function

    ''' <summary>
    ''' Resolves the province from a back-side line. With a space present, the whole line without
    ''' spaces is looked up in Provincias, directly and then through ObtenerCorreccion, and True is
    ''' returned on a hit. Failing that, the last word is dropped. A letters-only remainder is
    ''' accepted; otherwise the letters are rebuilt character by character. True is returned only
    ''' when a province is stored.
    ''' </summary>
    Private Function AsignarProvinciaDniB(STRCAD As String) As Boolean


        Dim res As Boolean = False
        Dim provincia As String = ""

        STRCAD = STRCAD.Replace("<", "")

        Dim indice As Integer = STRCAD.LastIndexOf(" ")

        If indice >= 0 Then
            'Al igual que si tenemos la dirección DOMICILIO LUGAR PROVINCIA BASURA continuamos sin mirar la basura que puede pasar porque esta es la forma de separar muchas lineas por el espacio en blanco
            provincia = STRCAD.Replace(" ", "")
            If Provincias.ExisteClave(provincia) Then
                _DNI.Provincia = provincia
                Return True
            Else
                Dim solucion As String = Provincias.ObtenerCorreccion(provincia)
                If Not String.IsNullOrEmpty(solucion) Then
                    _DNI.Provincia = solucion
                    Return True

                End If
                provincia = STRCAD.Substring(0, indice).Trim
                indice = provincia.LastIndexOf(" ")
                ' A one-letter first word (space at index 1) only matters for the "A CORUÑ"
                ' prefix. When the space is at index 4 or later, a trailing word that is not
                ' letters-only is cut off.
                If indice = 1 Then
                    If provincia.StartsWith("A CORUÑ") Then
                        _DNI.Provincia = "A CORUÑA"
                        Return True
                    End If
                ElseIf indice >= 4 Then

                    If Not EsCadenaSoloLetras(provincia.Substring(indice, provincia.Length - indice)) Then

                        provincia = STRCAD.Substring(0, indice + 1).Trim()
                    End If

                End If
            End If

        Else
            provincia = STRCAD.Trim
        End If

        If provincia.Length > 2 Then
            If EsCadenaSoloLetras(provincia) Then
                res = True
                _DNI.Provincia = ArreglarInicioLocyProvincia(provincia)
            Else
                provincia = ""
                ' Rebuild loop: non-letters are skipped until two characters are collected, and
                ' spaces are always kept. The first later non-space non-letter, or an "Ó", ends
                ' the name. Example: "12 AB 3X" yields " AB ": the digits are skipped, the space
                ' kept, then "AB" and the second space, and "3" stops it.
                For i As Integer = 0 To STRCAD.Length - 1

                    If Not Char.IsLetter(STRCAD, i) OrElse (provincia.Length >= 2 AndAlso STRCAD(i) = "Ó") Then
                        If STRCAD.Substring(i, 1) <> " " Then
                            If provincia.Length < 2 Then
                                Continue For
                            End If
                            Exit For
                        End If

                    End If
                    provincia = provincia + STRCAD(i)

                Next

                If provincia.Length > 2 Then
                    res = True
                    _DNI.Provincia = ArreglarInicioLocyProvincia(ArreglarPosibleLetras(provincia))
                End If
            End If
        End If

        Return res


    End Function

    'La segunda línea puede ser de un solo número
    Private Function AsignarSegundaLineaICaODniB(STRCAD As String) As Boolean
        ' Parses the MRZ dates line. The raw line is kept in glProcesarMRZ.SegundaLineaMRZ, except
        ' that a stored 30-character reading is replaced only by another of 30. After spaces are
        ' removed, the index of the first "<" picks the layout. 18 is the expected one; lower
        ' values mean characters were lost, and the position of "ESP" decides what can still be
        ' read; 19 or 20 mean extra characters before it. False is returned when there is no "<"
        ' or when the branch taken does not set res.
        Dim res As Boolean = False


        If Not String.IsNullOrEmpty(glProcesarMRZ.SegundaLineaMRZ) AndAlso glProcesarMRZ.SegundaLineaMRZ.Length = 30 Then
            If STRCAD.Length = 30 Then
                glProcesarMRZ.SegundaLineaMRZ = STRCAD
            End If
        Else
            glProcesarMRZ.SegundaLineaMRZ = STRCAD
        End If

        ' A leading "1 " is dropped only when the first "<" sits at index 19 of the spaced line.
        If STRCAD.StartsWith("1 ") Then
            Dim indice As Integer = STRCAD.IndexOf("<")
            If indice = 19 Then
                STRCAD = STRCAD.Substring(1, STRCAD.Length - 1)
            End If
        End If
        STRCAD = STRCAD.Replace(" ", "")

        Dim i As Integer = STRCAD.IndexOf("<")
        ' Collapsing "IVI" to "M" shortens the line by two. When "IVI" occurs before the "<", an
        ' index of 20 becomes 18 and the expected layout reads the line, which is why the index is
        ' recomputed.
        If i = 20 Then
            STRCAD = STRCAD.Replace("IVI", "M")
            i = STRCAD.IndexOf("<")
        End If
        If i = -1 Then Return res

        Select Case i
            ' Expected layout: birth date at 0 to 5, its check digit at 6, sex at 7, expiry at 8
            ' to 13, its check digit at 14, country at 15 to 17, and the last character as the
            ' final check digit.
            Case 18
                _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                res = True
            Case Is < 18

                ' With the first "<" early, the position j of "ESP" shows how much of the line
                ' survived. From 15 on, everything up to the expiry check digit is read. At 14,
                ' one character is missing before the country. From 8, birth date and sex are
                ' read; from 6, the birth date only. j stays -1 when ESP is absent, and res stays
                ' False except in that -1 branch.
                Dim j As Integer = STRCAD.IndexOf("ESP")
                If j > 0 Then
                    _DNI.CodigoPaisOCRB = "ESP"
                Else
                    j = j
                End If
                Select Case j
                    Case Is >= 15
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                    ' At 14, a non-numeric character at index 6 is taken as the sex, with the
                    ' birth check digit missing. The expiry then shifts to 7 to 12 and its check
                    ' digit to 13. Otherwise the sex is read at 7, a digit there becomes "M", and
                    ' the expiry is read at 8 to 13.
                    Case 14
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        If Not IsNumeric(_DNI.digitoControl2FecNacOCRB) Then
                            _DNI.SexoOCRB = _DNI.digitoControl2FecNacOCRB()
                            _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 6))
                            _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(13, 1))
                        Else
                            _DNI.SexoOCRB = ArreglarPosibleLetras(STRCAD.Substring(7, 1))
                            If IsNumeric(_DNI.SexoOCRB) Then
                                _DNI.SexoOCRB = "M"
                            End If
                            _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                        End If

                    Case Is >= 8
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        If Not IsNumeric(_DNI.digitoControl2FecNacOCRB) Then
                            _DNI.SexoOCRB = _DNI.digitoControl2FecNacOCRB()
                        Else
                            _DNI.SexoOCRB = ArreglarPosibleLetras(STRCAD.Substring(7, 1))
                            If IsNumeric(_DNI.SexoOCRB) Then
                                _DNI.SexoOCRB = "M"
                            End If

                        End If
                    Case Is >= 6
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    ' With no ESP, only a "<" at 17 is parsed. The country is read at 14 when that
                    ' character is E, so the expiry check digit is taken as missing, and at 15
                    ' otherwise.
                    Case -1 'quiere decir que no está porque es letter en la línea semio leida y finaliza en la posición 17.
                        'siempre ocurre esto cuando tenemos una línea basura.
                        If i = 17 Then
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
                            res = True
                        End If


                End Select

            Case Is < 21
                ' A "<" at 20 is read with a seven-character birth date and its check digit at 7.
                ' The sex is fixed to "M", the expiry read at 10 to 15, its check digit at 16, and
                ' the country at 17 to 19.
                If i = 20 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                    _DNI.SexoOCRB = "M"
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(10, 6))
                    _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(16, 1))
                    _DNI.CodigoPaisOCRB = STRCAD.Substring(17, 3)

                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                    res = True
                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                ElseIf i = 19 Then
                    ' At 19 there are three cases. Digits at 7 and 8 give sex "M" and an expiry
                    ' read from 9. A letter at 8 means a seven-character birth date with the sex
                    ' at 8. A letter at 7 gives the expected positions.
                    If IsNumeric(STRCAD.Substring(7, 2)) Then
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = "M"
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        res = True
                    ElseIf Char.IsLetter(STRCAD(8)) Then
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                        _DNI.SexoOCRB = STRCAD(8)
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        res = True
                    ElseIf Char.IsLetter(STRCAD(7)) Then
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = STRCAD(7)
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        res = True
                    End If

                End If


        End Select


        Return res


    End Function

    'La relamente esla primera línea.
    'Intentar obtener la primera línea de la linea tercera: Mejor en OCRB hacerlo desde la carab.
    Private Function AsignarTerceraLineaICaODniB(STRCAD As String) As Boolean
        ' Parses the MRZ names line into surnames and given name. The raw line goes to
        ' glProcesarMRZ.TereceraLineaMRZ with the same rule of keeping a 30-character reading.
        ' "<<" separates the surnames from the given name; within the surname part, single "<"
        ' separate words, and EsArticulo decides which surname a word joins. Lines without "<"
        ' return False. All three fields pass through ArreglarNombresyApellidosOCRB at the end.
        Dim res As Boolean = False
        Dim scad As String = ""

        If String.IsNullOrEmpty(STRCAD) Then Return res

        'Los espacios en blanco los mantenemos 
        If Not String.IsNullOrEmpty(glProcesarMRZ.TereceraLineaMRZ) AndAlso glProcesarMRZ.TereceraLineaMRZ.Length = 30 Then
            If STRCAD.Length = 30 Then
                glProcesarMRZ.TereceraLineaMRZ = STRCAD
            End If
        Else
            glProcesarMRZ.TereceraLineaMRZ = STRCAD
        End If


        Dim indice As Integer = STRCAD.IndexOf("<")
        If indice = -1 Then Return res

        ' An over-long reading with a space at index 1 loses its first and last characters before
        ' its spaces are removed.
        If STRCAD.Replace(" ", "").Length > 30 AndAlso STRCAD.Substring(1, 1) = " " Then
            STRCAD = STRCAD.Substring(1, STRCAD.Length - 2).Trim
        End If

        STRCAD = STRCAD.Replace(" ", "")

        If STRCAD.EndsWith("<") Then
            _DNI.EstaNombreCompletoMRZ = True
        Else
            _DNI.EstaNombreCompletoMRZ = False
        End If
        indice = STRCAD.IndexOf("<<")
        Dim nombres() As String

        If indice >= 0 Then
            ' Everything after "<<" becomes the given name, with "<" turned into spaces, and the
            ' surname words before it are split on "<". Example: "AAA<BBB<<CCC<DDD" gives the
            ' given name "CCC DDD" and the surnames "AAA" and "BBB".
            scad = STRCAD.Substring(indice, STRCAD.Length - indice)
            scad = scad.Replace("<", " ").Trim
            _DNI.NombrePropioCaraOCRB = scad
            nombres = STRCAD.Substring(0, indice).Split("<")
            Select Case nombres.Length
                Case 2
                    _DNI.NombreApellidoPrimeroOCRB = nombres(0)
                    _DNI.NombreApellidoSegundoOCRB = nombres(1)
                    res = True
                ' With three words, a middle article joins the second surname. Otherwise the
                ' middle word joins the first surname, and NombreApellidoPrimeroConfianza is set
                ' to 22 unless the first word is an article.
                Case 3
                    _DNI.NombreApellidoSegundoOCRB = nombres(2)
                    _DNI.NombreApellidoPrimeroOCRB = nombres(0)
                    If EsArticulo(nombres(1)) Then
                        _DNI.NombreApellidoSegundoOCRB = nombres(1) + " " + nombres(2)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = nombres(0) + " " + nombres(1)
                        If Not EsArticulo(nombres(0)) Then
                            _DNI.NombreApellidoPrimeroConfianza = 22
                        End If
                        'Primero es horiginal
                    End If
                Case Is < 2
                    _DNI.NombreApellidoPrimeroOCRB = nombres(0)
                ' With four or more words, the last is the second surname and the first word
                ' starts the first surname. The middle words join the second surname when word 1
                ' is not an article but word 2 is; otherwise they join the first.
                Case Is > 3
                    _DNI.NombreApellidoSegundoOCRB = nombres(nombres.GetUpperBound(0))
                    _DNI.NombreApellidoPrimeroOCRB = nombres(0)

                    If Not EsArticulo(nombres(1)) AndAlso EsArticulo(nombres(2)) Then

                        For i As Integer = nombres.GetUpperBound(0) - 1 To 1 Step -1
                            _DNI.NombreApellidoSegundoOCRB = nombres(i) + " " + _DNI.NombreApellidoSegundoOCRB

                        Next

                    Else
                        For i As Integer = 1 To nombres.GetUpperBound(0) - 1
                            _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB + " " + nombres(i)
                        Next

                    End If

                    res = True
            End Select
        Else
            ' Without "<<", words are taken in order. After the first word, words join the first
            ' surname up to and including the first one longer than 3 characters; the next word
            ' starts the second surname, and later ones are appended to it. Example:
            ' "AAAA<DE<BBBB<CCCC<DDDD" gives "AAAA DE BBBB" and "CCCC DDDD".
            nombres = STRCAD.Split("<")
            _DNI.NombreApellidoPrimeroOCRB = nombres(0)
            Dim k As Integer = 0
            For i As Integer = 1 To nombres.GetUpperBound(0)
                If k = 0 Then
                    If nombres(i).Length <= 3 Then
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB + " " + nombres(i)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB + " " + nombres(i)
                        k = 1
                    End If
                ElseIf k = 1 Then
                    _DNI.NombreApellidoSegundoOCRB = nombres(i)
                    res = True
                    k = 2
                Else
                    _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoSegundoOCRB + " " + nombres(i)
                End If

            Next

        End If
        ' If the first surname ends in a word of at most 3 characters that EsArticulo accepts,
        ' that word moves to the front of the second surname. With three or more words, an article
        ' just before it moves as well.
        If Not String.IsNullOrEmpty(_DNI.NombreApellidoSegundoOCRB) And Not String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroOCRB) Then
            indice = _DNI.NombreApellidoPrimeroOCRB.LastIndexOf(" ")
            If indice > 0 AndAlso _DNI.NombreApellidoPrimeroOCRB.Length - indice <= 4 Then
                nombres = _DNI.NombreApellidoPrimeroOCRB.Split(" ")
                If EsArticulo(nombres(nombres.GetUpperBound(0))) Then

                    _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(indice, _DNI.NombreApellidoPrimeroOCRB.Length - indice).Trim + " " + _DNI.NombreApellidoSegundoOCRB

                    _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, indice).Trim

                    If nombres.Length >= 3 Then
                        If EsArticulo(nombres(nombres.GetUpperBound(0) - 1)) Then
                            _DNI.NombreApellidoSegundoOCRB = nombres(nombres.GetUpperBound(0) - 1) + " " + _DNI.NombreApellidoSegundoOCRB
                            _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, _DNI.NombreApellidoPrimeroOCRB.Length - nombres(nombres.GetUpperBound(0) - 1).Length)
                        End If
                    End If
                End If
            End If

        End If

        _DNI.NombrePropioCaraOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombrePropioCaraOCRB)
        _DNI.NombreApellidoPrimeroOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoPrimeroOCRB)
        _DNI.NombreApellidoSegundoOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoSegundoOCRB)


        Return res

    End Function

    ''' <summary>
    ''' The address text is passed through QuitarAcentosLeidosOCR, then ArreglarSilabas with a trim,
    ''' then ArreglarCodigoVias, each step working on the previous result.
    ''' </summary>
    Public Sub AsignarDomicio(scad As String)
        _DNI.Domicilio = ModFuncionesCadenas.QuitarAcentosLeidosOCR(scad)
        _DNI.Domicilio = ArreglarSilabas(_DNI.Domicilio).Trim
        _DNI.Domicilio = ArreglarCodigoVias(_DNI.Domicilio)

    End Sub

    ''' <summary>
    ''' Parses the MRZ number line. The raw line goes to glProcesarMRZ.PrimeraLineaMRZ with the same
    ''' rule of keeping a 30-character reading. With "&lt;" and spaces removed, the last 10
    ''' characters give a check digit, 8 digits and a letter for NumerDocumentoOCRB; True is
    ''' returned only then. Lines of more than 15 compact characters also yield NumeroSoporte, 9
    ''' characters from a start index, and overwrite DigitoControl1NumDocOCRB with the character
    ''' after them.
    ''' </summary>
    Private Function AsignarPrimeraLineaICAO_eDni(STRCAD As String) As Boolean

        Dim res As Boolean = False
        Dim aux As String = ""

        If String.IsNullOrEmpty(STRCAD) Then Return res

        If Not String.IsNullOrEmpty(glProcesarMRZ.PrimeraLineaMRZ) AndAlso glProcesarMRZ.PrimeraLineaMRZ.Length = 30 Then
            If STRCAD.Length = 30 Then
                glProcesarMRZ.PrimeraLineaMRZ = STRCAD
            End If
        Else
            glProcesarMRZ.PrimeraLineaMRZ = STRCAD
        End If


        STRCAD = STRCAD.Replace(" ", "")
        aux = STRCAD
        aux = aux.replace("<", "")
        ' Example: if the text without "<" ends in "712345678Z", the check digit comes from "7"
        ' and the number from "12345678" plus "Z", each passed through its correction helper.
        If aux.Length > 10 Then
            aux = Microsoft.VisualBasic.Right(aux, 10)
            _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(Microsoft.VisualBasic.Left(aux, 1))
            _DNI.NumerDocumentoOCRB = ArreglarPosibleNumero(aux.Substring(1, 8)) + ArreglarPosibleLetras(aux.Substring(9, 1))
            res = True
        End If

        Dim indice As Integer = 5
        If STRCAD.Length > 15 Then
            If STRCAD.Length > 30 Then
                If Not STRCAD.StartsWith("I") Then
                    STRCAD = STRCAD.Substring(1, STRCAD.Length - 1)
                End If
            ElseIf STRCAD.Length < 30 Then
                'Si usa una A despúes del numero de soporte y no hay disponible un sellos 
                'puede confundir la A con espacio

                If _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI Then
                    indice = STRCAD.IndexOf("A")
                ElseIf _DNI.TipoDeDocumento = obmezaTipoDocumento.eDNI30 Then
                    indice = STRCAD.IndexOf("B")
                End If
                If indice > 7 OrElse indice = -1 Then
                    indice = 4
                End If

            End If
            _DNI.NumeroSoporte = STRCAD.Substring(indice, 9)
            _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(STRCAD.Substring(indice + 9, 1))
            ' When the 9 characters contain "I<", it becomes "IK" and the character at index 13 is
            ' appended. Any other "<" is removed and that character appended. "1K" becomes "IK",
            ' and a leading "AIKH1" becomes "AIK10". Index 13 is fixed and does not follow the
            ' start index.
            If _DNI.NumeroSoporte.Contains("I<") Then 'Aveces ocurre
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("I<", "IK") + STRCAD.Substring(13, 1)
            ElseIf _DNI.NumeroSoporte.Contains("<") Then 'Aveces está mal leido en la MRZ
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("<", "") + STRCAD.Substring(13, 1)
            ElseIf _DNI.NumeroSoporte.Contains("1K") Then  'Aveces está mal leido en la MRZ ‹1Kʹ
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("1K", "IK")
            ElseIf _DNI.NumeroSoporte.StartsWith("AIKH1") Then 'Aveces está mal leido en la MRZ ‹AIKH1ʹ 
                _DNI.NumeroSoporte = _DNI.NumeroSoporte.Replace("AIKH1", "AIK10")
            End If
        End If
        Return res

    End Function

    ''' <summary>
    ''' Reads the expiry date from the last 8 compact characters and takes what precedes it as the
    ''' support number. That is the 9 characters just before the date when the line has more than
    ''' 16, otherwise all of them; for example, a 14-character line gives a 6-character support
    ''' number. When no date is found and the support number is still empty, lines of 9 or more
    ''' characters not starting with DNI or DN1 are searched by space position. True is returned
    ''' when either field was set.
    ''' </summary>
    Private Function AsignarFechaCad_eDniCaraA30(strcad As String) As Boolean

        Dim res As Boolean = False
        Dim fecha As String = ""
        Dim scadOrg As String = strcad
        strcad = strcad.Replace(" ", "")
        If strcad.Length < 8 OrElse EsCadenaCorrectaSoloLetras(strcad) Then Return res

        fecha = ArreglarPosibleNumero(strcad.Substring(strcad.Length - 8, 8))

        If IsDate(DarFormatoFeccha(fecha, True)) Then
            _DNI.FechaCaducidad = fecha

            Select Case strcad.Length
                Case Is > 16
                    _DNI.NumeroSoporteCaraA = strcad.Substring(strcad.Length - 8 - 9, 9)
                Case Is <= 16
                    _DNI.NumeroSoporteCaraA = strcad.Substring(0, strcad.Length - 8)
            End Select
            res = True

            'Para asignar solo lanumro de soporte podemos buscar una linea más alante del punto de espacios con número de espacios en blancos
        ElseIf strcad.Length >= 9 AndAlso String.IsNullOrEmpty(_DNI.NumeroSoporteCaraA) Then

            If strcad.Substring(0, 3) = "DNI" OrElse strcad.Substring(0, 3) = "DN1" Then Return False
            Dim indice30 As Integer = scadOrg.IndexOf(" ")
            ' A first space at index 9 makes the first 9 characters the candidate. If the first
            ' space comes earlier and another follows, each space-separated token is tested with
            ' the eDNI30 format check, and the first match is used.
            If indice30 = 9 Then
                strcad = scadOrg.Substring(0, 9)
                If EsCadenaNumeroSoportePorFormato(strcad) Then
                    _DNI.NumeroSoporteCaraA = strcad
                    res = True
                End If

            ElseIf indice30 < 9 AndAlso scadOrg.IndexOf(" ", indice30 + 1) > 0 Then
                Dim vacios() As String = scadOrg.Split(" ")
                'estudio el 1 y le 2 para el número de soporte
                For i As Integer = 0 To vacios.GetUpperBound(0)
                    If EsCadenaNumeroSoportePorFormatoeDNI30(vacios(i)) Then
                        _DNI.NumeroSoporteCaraA = vacios(i)
                        res = True
                        Exit For
                    End If
                Next
                'Sobre todo el primero
                If Not res Then
                    For i As Integer = 0 To vacios.GetUpperBound(0)
                        If vacios(i).Trim.length = 9 Then
                            If EsCadenaNumeroSoportePorFormatoeDNI30(vacios(i)) Then
                                _DNI.NumeroSoporteCaraA = vacios(i)
                                res = True
                            End If
                            Exit For
                        End If
                    Next

                End If

            End If

        End If
        Return res


    End Function

    ''' <summary>
    ''' Always returns True. An empty corrected string leaves Localidad empty, which callers test
    ''' with = vbNullString; in VB that test is also True for "".
    ''' </summary>
    Private Function AsignarLocalidad(strcad As String) As Boolean
        _DNI.Localidad = CorregirCadenasLocalidadLugaNac(strcad)
        Return True
    End Function

    ''' <summary>
    ''' A string made only of digits is refused and leaves LugarNacimiento as it was, so a caller's
    ''' later test sees any earlier value.
    ''' </summary>
    Private Function AsignarLugarNacimiento(strcad As String) As Boolean

        Dim res As Boolean = False

        If ModFuncionesCadenas.EsCadenaSoloNumeros(strcad) Then
            Return res
        Else
            _DNI.LugarNacimiento = CorregirCadenasLocalidadLugaNac(strcad)

            res = True
        End If

        Return res
    End Function

    ''' <summary>
    ''' "I IA " is checked before "I " because the shorter prefix would also match it. "IA" followed
    ''' by a carriage return covers values joined with vbCr, as Localidad and LugarNacimiento are in
    ''' this class.
    ''' </summary>
    Private Function CorregirCadenasLocalidadLugaNac(strcad As String) As String
        Dim res As String = strcad

        res = ArreglarPosibleLetras(ArreglarInicioNombres(strcad))
        If res.StartsWith("I IA ") Then
            res = res.Substring(5, res.Length - 5).Trim
        ElseIf res.StartsWith("I ") Then
            res = res.Substring(2, res.Length - 2)
        ElseIf res.StartsWith("IA" & vbCr) Then
            res = res.Substring(3, res.Length - 3).Trim
        End If

        res = ModFuncionesCadenas.QuitarAcentosLeidosOCR(res)
        res = ArreglarSilabas(res)


        If EsDomiclioPadresLeidoConEspacios(res) Then
            res = ArreglarEspaciosIntercalados(res)
        End If

        ' Both trailing checks run in turn, so "XX V UV" first loses " UV" and then " V", leaving
        ' "XX".
        If res.EndsWith(" UV") Then
            res = res.Substring(0, res.Length - 3).Trim()
        End If
        If res.EndsWith(" V") Then
            res = res.Substring(0, res.Length - 2).Trim()
        End If

        Return res
    End Function

    'En numero de líneas ICAO
    Public Function NumeroLineasIcao_DNI(pArrOCR() As String) As Integer
        ' Counts lines that contain "<" or "IDESP", from the bottom up, and stops at 4, so the
        ' result is between 0 and 4.
        Dim res As Integer = 0

        Dim StrCad As String = ""
        Dim i As Integer
        For i = pArrOCR.GetUpperBound(0) To 0 Step -1
            StrCad = pArrOCR(i)
            If StrCad.IndexOf("<") >= 0 OrElse StrCad.IndexOf("IDESP") >= 0 Then
                '"<" siempre esta dentro
                res += 1
            End If
            If res >= 4 Then Exit For
        Next

        Return res
    End Function
#End Region


#Region " ********************************* eDni B30 *********************************"

    Public Function ObtenerDatos_eDni30B_Leidoalreves(arrOCRLimp() As String) As Resultado
        Dim R As New Resultado

        R.Codigo = EResultado.Correcto
        Dim linea As Integer = 0

        Dim ListaCadenas As New Microsoft.VisualBasic.Collection

        Try

            Dim UltimalineaArray As Integer = arrOCRLimp.GetUpperBound(0)
            Dim linea_domicilio As Integer = 0

            If Not AsignarPrimeraLineaICAO_eDni(arrOCRLimp(0)) Then
                linea += 1
            End If
            If Not AsignarSegundaLineaICaODniB(arrOCRLimp(1)) Then
                linea += 1
            End If
            If Not AsignarTerceraLineaICaODniB(arrOCRLimp(2)) Then
                linea += 1
            End If

            linea_domicilio = 3


            If Not NoleerDomicilio Then AsignarDomicio(arrOCRLimp(linea_domicilio))
            'Asignamos la localidad

            AsignarLocalidad(arrOCRLimp(linea_domicilio + 1))
            If _DNI.Localidad = vbNullString Then
                linea += 1
                'ver si es que ocupa dos lineas nuevamente 

                'En los casos siguiente podría quedar provincia sin localidad y solo el domicilio .
                If UltimalineaArray = 10 OrElse (Not Provincias.ExisteClave(arrOCRLimp(linea_domicilio + 2)) AndAlso UltimalineaArray = 9) Then


                    ''Aquí si habria que asignar la localidad
                    Dim strLineaLocalidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 2))))
                    If Not String.IsNullOrEmpty(strLineaLocalidad) Then
                        AsignarLocalidad(QuitarAcentosLeidosOCR(strLineaLocalidad))
                    End If

                End If

            ElseIf (UltimalineaArray = 10 OrElse (Not Provincias.ExisteClave(arrOCRLimp(linea_domicilio + 2)) AndAlso UltimalineaArray = 9)) Then
                Dim strLineaLocalidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 2))))
                If Not String.IsNullOrEmpty(strLineaLocalidad) Then
                    _DNI.Localidad = _DNI.Localidad & vbCr & QuitarAcentosLeidosOCR(strLineaLocalidad)
                    linea_domicilio = linea_domicilio + 1
                End If


            End If

            If Not AsignarProvinciaDniB(arrOCRLimp(linea_domicilio + 2)) Then
                linea += 1
            End If
            AsignarLugarNacimiento(arrOCRLimp(linea_domicilio + 3))
            If _DNI.LugarNacimiento = vbNullString Then
                linea += 1
            End If
            'Ponemos la provincia pode ser que salga el mismo LUGAR DE TOLEDO TOLEDO
            If (UltimalineaArray = 9 AndAlso linea_domicilio = 3) OrElse UltimalineaArray = 10 Then
                ' Birthplace takes a second line, joined with vbCr, only for an upper bound of 10,
                ' or 9 when the locality used a single line. This keeps the last two positions for
                ' province of birth and parents.
                _DNI.LugarNacimiento = _DNI.LugarNacimiento + vbCr + ArreglarPosibleLetras(arrOCRLimp(linea_domicilio + 4))
                linea_domicilio += 1
            End If
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 4))))

            AsignarPadres_eDniB(arrOCRLimp(linea_domicilio + 5))


        Catch ex As Exception

        End Try

        Return R
    End Function

    ''' <summary>
    ''' Entry point for the back side. After the column titles are removed,
    ''' ArrayOCRDesestructCompletoeDni30 names the layout, and five known layouts go to their own
    ''' routines. Other arrays pass two nine-line checks, then a positional reading by size. Eight
    ''' and seven lines have fixed positions with the MRZ last, while larger arrays use the movable
    ''' locality and birthplace logic. Arrays of fewer than 7 lines return Correcto untouched, and
    ''' exceptions are discarded.
    ''' </summary>
    Public Function ObtenerDatos_eDni30B(arrOCRLimp() As String) As Resultado
        Dim R As New Resultado
        R.Codigo = EResultado.Correcto
        Dim linea As Integer = 0

        Dim ListaCadenas As New Microsoft.VisualBasic.Collection

        Try
            ' Column titles are removed first, so the layout classification and every position
            ' below refer to the cleaned array.
            arrOCRLimp = LimpiarArrayOCRColumnaTituloeDni30B(arrOCRLimp)


            'Quita linea de "/"
            Dim tipo As TiposArrayDesectructuradoeDNI30 = ArrayOCRDesestructCompletoeDni30(arrOCRLimp)
            Select Case tipo
                Case TiposArrayDesectructuradoeDNI30.ArrayIcaoen012Invertido
                    Return ObtenerDatos_eDni30B_Leidoalreves(arrOCRLimp)
                Case TiposArrayDesectructuradoeDNI30.Array9Icaoen234      'solonumeroInvertido
                    Return ObtenerDatos_eDni30B_Desectructurado(arrOCRLimp)
                Case TiposArrayDesectructuradoeDNI30.Array9Icaoen078      '099
                    Return ObtenerDatos_eDni30B_Desectructurado078(arrOCRLimp)
                Case TiposArrayDesectructuradoeDNI30.Array9Icaoen123
                    Return ObtenerDatos_eDni30B_Desectructurado123(arrOCRLimp)
                Case TiposArrayDesectructuradoeDNI30.Array9Icaoen345
                    Return ObtenerDatos_eDni30B_Desectructurado345(arrOCRLimp)
                Case Else

                    'Problema con la última y dos primeras). LEO SOLO UNA Línea porque he leido todo del reverso.
                    'Array de 9 lineas pero con la primera que solo puede tener la ICAO. No es una de las lineas que limpiamos.

                    If arrOCRLimp.Length = 9 AndAlso arrOCRLimp(7).Contains("<") AndAlso arrOCRLimp(2).Length > arrOCRLimp(0).Length AndAlso ModFuncionesCadenas.EsCadenaDomicilio(arrOCRLimp(2), True) AndAlso Provincias.ExisteClave(arrOCRLimp(1)) Then
                        Return ObtenerDatos_eDni30B_Direccion3(arrOCRLimp)
                    End If


                    'Segundo problema
                    'Array de 9 lineas pero con la primera que puede tener todo el resto. No es una de las lineas que limpiamos.

                    If arrOCRLimp.Length = 9 AndAlso arrOCRLimp(7).Contains("<") AndAlso arrOCRLimp(1).Length > arrOCRLimp(0).Length AndAlso ModFuncionesCadenas.EsCadenaDomicilio(arrOCRLimp(1), True) AndAlso Provincias.ExisteClave(arrOCRLimp(2)) Then
                        Return ObtenerDatos_eDni30B_Direccion2(arrOCRLimp)
                    End If

                    '9,8,7,6, 1 y 2
                    Dim UltimalineaArray As Integer = arrOCRLimp.GetUpperBound(0)
                    Dim linea_domicilio As Integer = 0
                    If UltimalineaArray < 6 Then Return R

                    ' Eight lines: address, locality, birthplace, province of birth, parents, then
                    ' the three MRZ lines. No province line is read.
                    If UltimalineaArray = 7 Then
                        If Not NoleerDomicilio Then AsignarDomicio(arrOCRLimp(linea_domicilio))
                        AsignarLocalidad(arrOCRLimp(linea_domicilio + 1))
                        AsignarLugarNacimiento(arrOCRLimp(linea_domicilio + 2))
                        _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 3))))
                        AsignarPadres_eDniB(arrOCRLimp(linea_domicilio + 4))
                        If Not AsignarPrimeraLineaICAO_eDni(arrOCRLimp(linea_domicilio + 5)) Then
                            linea += 1
                        End If
                        AsignarSegundaLineaICaODniB(arrOCRLimp(linea_domicilio + 6))
                        If Not AsignarTerceraLineaICaODniB(arrOCRLimp(linea_domicilio + 7)) Then
                            linea += 1
                        End If
                    ElseIf UltimalineaArray = 6 Then
                        If Not NoleerDomicilio Then AsignarDomicio(arrOCRLimp(linea_domicilio))
                        AsignarLocalidad(arrOCRLimp(linea_domicilio + 1))
                        AsignarLugarNacimiento(arrOCRLimp(linea_domicilio + 2))
                        'Lugar de nacimiento y provincia juntas
                        AsignarPadres_eDniB(arrOCRLimp(linea_domicilio + 3))

                        If Not AsignarPrimeraLineaICAO_eDni(arrOCRLimp(linea_domicilio + 4)) Then
                            linea += 1
                        End If
                        AsignarSegundaLineaICaODniB(arrOCRLimp(linea_domicilio + 5))
                        If Not AsignarTerceraLineaICaODniB(arrOCRLimp(linea_domicilio + 6)) Then
                            linea += 1
                        End If

                    Else

                        If Not NoleerDomicilio Then AsignarDomicio(arrOCRLimp(linea_domicilio))
                        'Asignamos la localidad

                        AsignarLocalidad(arrOCRLimp(linea_domicilio + 1))
                        If _DNI.Localidad = vbNullString Then
                            linea += 1
                            'ver si es que ocupa dos lineas nuevamente 

                            'En los casos siguiente podría quedar provincia sin localidad y solo el domicilio .
                            If UltimalineaArray = 10 OrElse (Not Provincias.ExisteClave(arrOCRLimp(linea_domicilio + 2)) AndAlso UltimalineaArray = 9) Then


                                ''Aquí si habria que asignar la localidad
                                Dim strLineaLocalidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 2))))
                                If Not String.IsNullOrEmpty(strLineaLocalidad) Then
                                    AsignarLocalidad(strLineaLocalidad)
                                End If

                            End If

                        ElseIf (UltimalineaArray = 10 OrElse (Not Provincias.ExisteClave(arrOCRLimp(linea_domicilio + 2)) AndAlso UltimalineaArray = 9)) Then
                            Dim strLineaLocalidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 2))))
                            If Not String.IsNullOrEmpty(strLineaLocalidad) Then
                                _DNI.Localidad = _DNI.Localidad & vbCr & QuitarAcentosLeidosOCR(strLineaLocalidad)
                                linea_domicilio = linea_domicilio + 1
                            End If


                        End If

                        If Not AsignarProvinciaDniB(arrOCRLimp(linea_domicilio + 2)) Then
                            linea += 1
                        End If
                        AsignarLugarNacimiento(arrOCRLimp(linea_domicilio + 3))
                        If _DNI.LugarNacimiento = vbNullString Then
                            linea += 1
                        End If
                        'Ponemos la provincia pode ser que salga el mismo LUGAR DE TOLEDO TOLEDO
                        If (UltimalineaArray = 9 AndAlso linea_domicilio = 0) OrElse UltimalineaArray = 10 Then
                            ' For an upper bound of 10, or 9 with no locality shift, birthplace
                            ' takes a second line. AsignarLugarNacimiento then runs again on the
                            ' joined text, so the whole value goes through the corrections.
                            ' Example: an upper bound of 10 with a locality found gives province
                            ' 3, birthplace 4 and 5, province of birth 6, parents 7 and MRZ 8 to
                            ' 10.
                            _DNI.LugarNacimiento = _DNI.LugarNacimiento + vbCr + arrOCRLimp(linea_domicilio + 4)
                            AsignarLugarNacimiento(_DNI.LugarNacimiento)
                            linea_domicilio = linea_domicilio + 1
                        End If
                        _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 4))))

                        AsignarPadres_eDniB(arrOCRLimp(linea_domicilio + 5))

                        If arrOCRLimp.GetUpperBound(0) >= 8 Then
                            If Not AsignarPrimeraLineaICAO_eDni(arrOCRLimp(linea_domicilio + 6)) Then
                                linea += 1
                            End If
                            AsignarSegundaLineaICaODniB(arrOCRLimp(linea_domicilio + 7))
                            If Not AsignarTerceraLineaICaODniB(arrOCRLimp(linea_domicilio + 8)) Then
                                linea += 1
                            End If
                        End If


                    End If
            End Select

        Catch ex As Exception

        End Try

        Return R
    End Function


    Public Function ObtenerDatos_eDni30B_Direccion(arrOCRLimp() As String) As Resultado

        Dim R As New Resultado
        R.Codigo = EResultado.Correcto

        Try

            Select Case arrOCRLimp.GetUpperBound(0)
                Case 0

                    AsignarDomicio(arrOCRLimp(0))
                Case 1
                    If arrOCRLimp(0).Length < arrOCRLimp(1).Length AndAlso arrOCRLimp(0).Length < 15 Then
                        AsignarDomicio(arrOCRLimp(1))
                    Else
                        AsignarDomicio(arrOCRLimp(0))
                    End If

                Case Else

                    If arrOCRLimp(0).Length < arrOCRLimp(1).Length Then
                        AsignarDomicio(arrOCRLimp(1))
                    Else
                        AsignarDomicio(arrOCRLimp(0))
                    End If
            End Select


        Catch ex As Exception

        End Try

        Return R

    End Function

    Public Function ObtenerDatos_eDni30B_Desectructurado(arrOCRLimp() As String) As Resultado
        Dim R As New Resultado

        R.Codigo = EResultado.Correcto
        Dim linea As Integer = 0

        Try


            Dim Ultimalinea As Integer = arrOCRLimp.GetUpperBound(0)
            Dim linea_domicilio As Integer = 0

            linea_domicilio = 0
            If Not NoleerDomicilio Then AsignarDomicio(arrOCRLimp(linea_domicilio))
            AsignarLocalidad(arrOCRLimp(linea_domicilio + 1))
            If Not AsignarPrimeraLineaICAO_eDni(arrOCRLimp(linea_domicilio + 2)) Then
                linea += 1
            End If
            If Not AsignarSegundaLineaICaODniB(arrOCRLimp(linea_domicilio + 3)) Then
                linea += 1
            End If

            If Not AsignarTerceraLineaICaODniB(arrOCRLimp(linea_domicilio + 4)) Then
                linea += 1
            End If
            If Not AsignarProvinciaDniB(arrOCRLimp(linea_domicilio + 5)) Then
                linea += 1
            End If
            AsignarLugarNacimiento(arrOCRLimp(linea_domicilio + 6))

            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 7))))


            AsignarPadres_eDniB(arrOCRLimp(linea_domicilio + 8))
        Catch ex As Exception

        End Try

        Return R


    End Function


    Public Function ObtenerDatos_eDni30B_Desectructurado078(arrOCRLimp() As String) As Resultado
        Dim R As New Resultado

        R.Codigo = EResultado.Correcto


        Try


            Dim Ultimalinea As Integer = arrOCRLimp.GetUpperBound(0)
            Dim linea_domicilio As Integer = 0

            linea_domicilio = 0
            AsignarPrimeraLineaICAO_eDni(arrOCRLimp(linea_domicilio))
            If Not NoleerDomicilio Then AsignarDomicio(arrOCRLimp(linea_domicilio + 1))
            AsignarLocalidad(arrOCRLimp(linea_domicilio + 2))
            AsignarProvinciaDniB(arrOCRLimp(linea_domicilio + 3))

            AsignarLugarNacimiento(arrOCRLimp(linea_domicilio + 4))
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 5))))
            AsignarPadres_eDniB(arrOCRLimp(linea_domicilio + 6))
            AsignarSegundaLineaICaODniB(arrOCRLimp(linea_domicilio + 7))
            AsignarTerceraLineaICaODniB(arrOCRLimp(linea_domicilio + 8))
        Catch ex As Exception

        End Try

        Return R

    End Function


    Public Function ObtenerDatos_eDni30B_Desectructurado123(arrOCRLimp() As String) As Resultado
        Dim R As New Resultado

        R.Codigo = EResultado.Correcto


        Try


            Dim Ultimalinea As Integer = arrOCRLimp.GetUpperBound(0)
            Dim linea_domicilio As Integer = 0

            linea_domicilio = 0
            AsignarPrimeraLineaICAO_eDni(arrOCRLimp(linea_domicilio + 1))
            If Not NoleerDomicilio Then AsignarDomicio(arrOCRLimp(linea_domicilio))
            AsignarLocalidad(arrOCRLimp(linea_domicilio + 4))
            AsignarProvinciaDniB(arrOCRLimp(linea_domicilio + 5))
            AsignarLugarNacimiento(arrOCRLimp(linea_domicilio + 6))
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 7))))
            AsignarPadres_eDniB(arrOCRLimp(linea_domicilio + 8))
            AsignarSegundaLineaICaODniB(arrOCRLimp(linea_domicilio + 2))
            AsignarTerceraLineaICaODniB(arrOCRLimp(linea_domicilio + 3))
        Catch ex As Exception

        End Try

        Return R

    End Function

    Public Function ObtenerDatos_eDni30B_Desectructurado345(arrOCRLimp() As String) As Resultado
        Dim R As New Resultado

        R.Codigo = EResultado.Correcto


        Try


            Dim Ultimalinea As Integer = arrOCRLimp.GetUpperBound(0)
            Dim linea_domicilio As Integer = 0

            linea_domicilio = 0
            AsignarPrimeraLineaICAO_eDni(arrOCRLimp(linea_domicilio + 3))
            If Not NoleerDomicilio Then AsignarDomicio(arrOCRLimp(linea_domicilio + 2))
            AsignarLocalidad(arrOCRLimp(linea_domicilio))
            AsignarProvinciaDniB(arrOCRLimp(linea_domicilio + 1))
            AsignarLugarNacimiento(arrOCRLimp(linea_domicilio + 6))
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 7))))
            AsignarPadres_eDniB(arrOCRLimp(linea_domicilio + 8))
            AsignarSegundaLineaICaODniB(arrOCRLimp(linea_domicilio + 4))
            AsignarTerceraLineaICaODniB(arrOCRLimp(linea_domicilio + 5))

        Catch ex As Exception

        End Try

        Return R

    End Function


    Public Function ObtenerDatos_eDni30B_Direccion3(arrOCRLimp() As String) As Resultado

        Dim R As New Resultado
        R.Codigo = EResultado.Correcto

        Try


            Dim Ultimalinea As Integer = arrOCRLimp.GetUpperBound(0)
            Dim linea_domicilio As Integer = 0

            linea_domicilio = 0

            AsignarPrimeraLineaICAO_eDni(arrOCRLimp(linea_domicilio + 6))

            If NoleerDomicilio Then
            Else
                AsignarDomicio(arrOCRLimp(linea_domicilio + 2))
            End If

            AsignarLocalidad(arrOCRLimp(linea_domicilio))
            AsignarProvinciaDniB(arrOCRLimp(linea_domicilio + 1))

            AsignarLugarNacimiento(arrOCRLimp(linea_domicilio + 3))
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 4))))
            AsignarPadres_eDniB(arrOCRLimp(linea_domicilio + 5))
            AsignarSegundaLineaICaODniB(arrOCRLimp(linea_domicilio + 7))
            AsignarTerceraLineaICaODniB(arrOCRLimp(linea_domicilio + 8))
        Catch ex As Exception

        End Try

        Return R

    End Function

    Public Function ObtenerDatos_eDni30B_Direccion2(arrOCRLimp() As String) As Resultado

        Dim R As New Resultado
        R.Codigo = EResultado.Correcto

        Try
            Dim Ultimalinea As Integer = arrOCRLimp.GetUpperBound(0)
            Dim linea_domicilio As Integer = 0

            linea_domicilio = 0

            AsignarPrimeraLineaICAO_eDni(arrOCRLimp(linea_domicilio + 6))

            If Not NoleerDomicilio Then AsignarDomicio(arrOCRLimp(linea_domicilio + 1))
            AsignarLocalidad(arrOCRLimp(linea_domicilio))
            AsignarProvinciaDniB(arrOCRLimp(linea_domicilio + 2))
            AsignarLugarNacimiento(arrOCRLimp(linea_domicilio + 3))
            _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 4))))
            AsignarPadres_eDniB(arrOCRLimp(linea_domicilio + 5))

            AsignarSegundaLineaICaODniB(arrOCRLimp(linea_domicilio + 7))
            AsignarTerceraLineaICaODniB(arrOCRLimp(linea_domicilio + 8))
        Catch ex As Exception

        End Try

        Return R

    End Function

    Public Function ObtenerDatos_eDni30B_SoloDatos(arrOCRLimp() As String) As Resultado
        Dim R As New Resultado
        R.Codigo = EResultado.Correcto
        Dim linea As Integer = 0

        Dim ListaCadenas As New Microsoft.VisualBasic.Collection

        Try


            Dim Ultimalinea As Integer = arrOCRLimp.GetUpperBound(0)
            Dim linea_domicilio As Integer = -1


            '4 líneas
            If Ultimalinea < 3 Then
                Return R
            End If

            If Ultimalinea = 3 Then
                If Provincias.ExisteClave(arrOCRLimp(0)) Then
                    If Not AsignarProvinciaDniB(arrOCRLimp(0)) Then
                        linea += 1
                    End If

                    AsignarLugarNacimiento(arrOCRLimp(1))
                    If _DNI.LugarNacimiento = vbNullString Then
                        linea += 1
                    End If

                    _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(2))))
                    AsignarPadres_eDniB(arrOCRLimp(3))
                Else
                    AsignarLocalidad(arrOCRLimp(0))
                    If _DNI.Localidad = vbNullString Then
                        linea += 1
                    End If

                    If Not AsignarProvinciaDniB(arrOCRLimp(1)) Then
                        linea += 1
                    End If

                    AsignarLugarNacimiento(arrOCRLimp(2))
                    If _DNI.LugarNacimiento = vbNullString Then
                        linea += 1
                    End If


                    AsignarPadres_eDniB(arrOCRLimp(3))
                End If
                Return R
            End If

            'Y padres vienendivididos en varias líneas 
            If Ultimalinea > 4 Then
                ' The bound is re-read from the array returned here, since every later branch
                ' tests it.
                arrOCRLimp = ArrayDatosCorregirPadresDivididoseDNI30(arrOCRLimp)
                Ultimalinea = arrOCRLimp.GetUpperBound(0)
            End If

            'Pasamos los domimincos Padres
            AsignarLocalidad(arrOCRLimp(linea_domicilio + 1))
            If _DNI.Localidad = vbNullString Then
                linea += 1
                'ver si es que ocupa dos lineas nuevamente 

                'En los casos siguiente podría quedar provincia sin localidad y solo el domicilio .
                If Ultimalinea = 10 OrElse (Not Provincias.ExisteClave(arrOCRLimp(linea_domicilio + 2)) AndAlso Ultimalinea = 9) Then


                    ''Aquí si habria que asignar la localidad
                    Dim strLineaLocalidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 2))))
                    If Not String.IsNullOrEmpty(strLineaLocalidad) Then
                        AsignarLocalidad(strLineaLocalidad)
                    End If

                End If

            ElseIf Ultimalinea = 5 AndAlso Not Provincias.ExisteClave(arrOCRLimp(linea_domicilio + 2)) Then
                Dim strLineaLocalidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 2))))
                If Not String.IsNullOrEmpty(strLineaLocalidad) Then
                    _DNI.Localidad = _DNI.Localidad & vbCr & QuitarAcentosLeidosOCR(strLineaLocalidad)
                    linea_domicilio = linea_domicilio + 1
                End If


            ElseIf Ultimalinea = 6 AndAlso Not Provincias.ExisteClave(arrOCRLimp(linea_domicilio + 2)) AndAlso Provincias.ExisteClave(arrOCRLimp(linea_domicilio + 3)) Then


                Dim strLineaLocalidad As String = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 2))))
                If Not String.IsNullOrEmpty(strLineaLocalidad) Then
                    _DNI.Localidad = _DNI.Localidad & vbCr & QuitarAcentosLeidosOCR(strLineaLocalidad)
                    linea_domicilio = linea_domicilio + 1
                End If


            ElseIf Ultimalinea = 5 OrElse Ultimalinea = 6 Then
                'Puede coincidir que copiando la pase igual que si la dosis existen es porque está añadiendo la ultima línea de la dirección.


                If Provincias.ExisteClave(arrOCRLimp(linea_domicilio + 2)) AndAlso arrOCRLimp(linea_domicilio + 2).Replace(" ", "") = arrOCRLimp(linea_domicilio + 3).Replace(" ", "") Then
                    _DNI.Localidad = ArreglarDoblesEspacios(_DNI.Localidad).Trim + vbCr + arrOCRLimp(linea_domicilio + 2).Trim
                    linea_domicilio = linea_domicilio + 1
                End If
            End If

            If Not AsignarProvinciaDniB(arrOCRLimp(linea_domicilio + 2)) Then
                linea += 1
            End If
            AsignarLugarNacimiento(arrOCRLimp(linea_domicilio + 3))
            If _DNI.LugarNacimiento = vbNullString Then
                linea += 1
            End If


            If (Ultimalinea = 5 AndAlso linea_domicilio = -1) OrElse (Ultimalinea = 6 AndAlso linea_domicilio = -1) Then
                If _DNI.LugarNacimiento = vbNullString Then
                    _DNI.LugarNacimiento = arrOCRLimp(linea_domicilio + 4)
                    AsignarLugarNacimiento(_DNI.LugarNacimiento)
                Else
                    _DNI.LugarNacimiento = _DNI.LugarNacimiento + vbCr + arrOCRLimp(linea_domicilio + 4)
                    AsignarLugarNacimiento(_DNI.LugarNacimiento)
                End If

                linea_domicilio = linea_domicilio + 1
            End If
            If Ultimalinea > 3 Then
                _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(ArreglarInicioNombres(ArreglarLetraSolaFinalApellidosPConducirExtranjeros(arrOCRLimp(linea_domicilio + 4))))
                ' If the corrected province of birth is not a key but the raw line without spaces
                ' is, the raw form is kept.
                If Not Provincias.ExisteClave(_DNI.ProvinciaNacimiento) AndAlso Provincias.ExisteClave(arrOCRLimp(linea_domicilio + 4).Replace(" ", "")) Then
                    _DNI.ProvinciaNacimiento = arrOCRLimp(linea_domicilio + 4).Replace(" ", "")
                End If
                AsignarPadres_eDniB(arrOCRLimp(linea_domicilio + 5))
            End If

        Catch ex As Exception
            Return R
        End Try

        Return R
    End Function

#End Region


#Region " ********************************* eDni A30 *********************************"
    ''' <summary>
    ''' Reads the support number from the bottom up, like ObtenerDatos_eDniA_Numero: the lowest line
    ''' with at least 7 visible characters is stored. It is stored whole when it has up to 9.
    ''' Otherwise 9 compact characters are kept, starting at index 1 when the spaced line had a
    ''' space at index 1, else at index 0. Exceptions are discarded and R stays Correcto.
    ''' </summary>
    Public Function ObtenerDatos_eDniA30_NumeroSoporte(arrOCRLimp() As String) As Resultado
        Dim R As New Resultado
        Dim scad As String = ""
        Dim sCadNormal As String = ""
        Dim sCadOCR As String = "" 'cadena crudada con todos los espacios
        R.Codigo = EResultado.Correcto
        Dim lineaFechasYSexo As Boolean = False
        Dim Ultimalinea As Integer = arrOCRLimp.GetUpperBound(0)
        Dim ListaCadenas As New Microsoft.VisualBasic.Collection
        Try

            If String.IsNullOrEmpty(arrOCRLimp(Ultimalinea).Replace(" ", "").Replace(vbLf, "").Trim) Then
                If arrOCRLimp.GetUpperBound(0) = 0 Then
                    Return R
                End If
            End If
            'buscamos de abajo hacia arriba para que lea siempre el último número que se lleganto

            While Ultimalinea >= 0
                sCadNormal = arrOCRLimp(Ultimalinea).Replace(vbLf, "").Trim
                sCadOCR = sCadNormal.Replace(" ", "")
                If lineaFechasYSexo = False AndAlso sCadOCR.Length >= 7 Then
                    Dim indice As Integer = sCadNormal.IndexOf(" ")

                    If sCadOCR.Length <= 9 Then
                        'quiere decir que al número se le ha colado la X delante
                        _DNI.NumeroSoporteCaraA = sCadOCR
                    Else
                        If indice = 1 Then
                            'puede estar leido con una ñ 
                            sCadNormal = Microsoft.VisualBasic.Trim((sCadOCR.Substring(1, 9)))
                        Else
                            sCadNormal = Microsoft.VisualBasic.Trim((sCadOCR.Substring(0, 9)))
                        End If
                        _DNI.NumeroSoporteCaraA = sCadNormal
                    End If

                    lineaFechasYSexo = True

                    Exit While
                ElseIf lineaFechasYSexo = False AndAlso sCadNormal.Replace(" ", "").Length > 2 Then
                    ListaCadenas.Add(sCadNormal)
                End If
                lineaFechasYSexo = False
                Ultimalinea -= 1
            End While
            'La cadena de la que leemos el número está almacenada sin espacios en scad. Si el numero se ha leido mal.
            'Yo busco en la cadena que me he guardado en la colección  y otemdo la cadena antes d e ue se  incie el numero. 
            'pues en algunos casos lee "X" " 1" delante del numero. Y como son cadenas igual de válidas no se dan cuenta si se lee más de un número
            If String.IsNullOrEmpty(_DNI.NumeroSoporteCaraA) Then
                For Each s As String In ListaCadenas
                    sCadNormal = s
                    scad = sCadNormal.Replace(" ", "")


                    If scad.Length = 8 Or scad.Length = 7 Then
                        _DNI.NumeroSoporteCaraA = scad

                    ElseIf scad.Length > 8 And scad.Length < 11 Then
                        scad = Right(scad, 9)
                        _DNI.NumeroSoporteCaraA = scad
                    End If
                Next

            End If
        Catch ex As Exception

        End Try


        Return R
    End Function

#End Region


End Class
