''' <summary>
''' Reads the cleaned OCR lines of one side of an identity card and writes each field it recognises
''' into the document object given to the constructor. ObtenerDatos_NIEVerdeA walks the lines in
''' order and offers each one to the parsers in a fixed sequence: name, birth data, document number
''' with nationality, address, then locality and province. The first parser that claims a line stops
''' the later ones from seeing it, and each parser is used for one line at most. The birth, number
''' and address parsers first cut a leading title column with EliminarColumnaTitulo, then split on
''' single spaces and pick tokens by count and position. The only state the methods share is _DNI.
''' </summary>
Friend Class Class_NIEVerdeObtenerDatos
    ''' <summary>
    ''' Target for every parsed field. It is set once in the constructor, and each parser writes
    ''' straight into it, some by appending to what it already holds.
    ''' </summary>
    Private Property _DNI As ntnDocumentoIdentidad

    ''' <summary>
    ''' The argument is typed Object and is converted to ntnDocumentoIdentidad on assignment, so an
    ''' object of another type fails here with an InvalidCastException rather than at compile time.
    ''' </summary>
    Public Sub New(ByVal DNI As Object)
        Me._DNI = DNI
    End Sub
    ''' <summary>
    ''' Codigo is set to Correcto before any parsing and is never changed, so the result does not
    ''' say which fields were found; the values must be read from the document object. An empty
    ''' array makes GetUpperBound return -1 and the loop does not run.
    ''' </summary>
    Friend Function ObtenerDatos_NIEVerdeA(ByVal arrOCRLimp() As String) As Resultado
        'aquí sacamos los datos que son comunes a todas las versiones de los dni
        'y pasamos a los objetos correspondientes
        'en el proceso de obtrner los datos lo haremos linea a linea de texto  leido
        'DNI Policía Nacional, OCR tipo A, OCR tipo B, codificación tipo 1
        Dim resultado As New Resultado()
        Dim strLinea As String = ""

        resultado.Codigo = EResultado.Correcto

        ' Set when a parser claims the current line so that later parsers skip it; reset at the
        ' end of each iteration. Each b flag below lets its parser succeed once.
        Dim flagLineaAnalizada As Boolean = False
        Dim bnombre_Apell As Boolean = False
        Dim bFechanacimiento_lugar_paisnac As Boolean = False
        Dim bnum_Nacion As Boolean = False
        Dim bDomicio As Boolean = False
        Dim bLocalidad_Provincia As Boolean = False
        Dim buesVerdeAs As Boolean = False
        Dim iNumImagen As Integer = 0

        Dim ColArrayLineasDNI As New Collection

        ' Any exception inside the loop, for example an index error in a parser, ends the scan
        ' silently; fields already written stay in _DNI and the result is returned as it was set.
        Try
            iNumImagen = 0
            ' With more than six lines (upper bound above 5), a first line that contains "1111" or
            ' starts with "SUPE" or "E1;" is skipped and scanning starts at index 1; shorter
            ' inputs always start at index 0.
            If arrOCRLimp.GetUpperBound(0) > 5 Then
                If arrOCRLimp(0).Contains("1111") OrElse arrOCRLimp(0).StartsWith("SUPE") OrElse arrOCRLimp(0).StartsWith("E1;") Then
                    iNumImagen = 1
                End If
            End If

            While iNumImagen <= arrOCRLimp.GetUpperBound(0)
                strLinea = Trim(arrOCRLimp(iNumImagen))

                'apellidos y nombre
                If Not bnombre_Apell Then
                    ' Tried on every line until it succeeds; it accepts any line of two or more
                    ' tokens whose split yields a first name, so the first such line is normally
                    ' taken as the name.
                    If AsignarNombreApellidos(strLinea) Then
                        bnombre_Apell = True
                        flagLineaAnalizada = True
                    End If
                End If

                'Buscamos la fecha de nacimiento y lugar de nacimiento
                If Not flagLineaAnalizada Then
                    If Not bFechanacimiento_lugar_paisnac Then
                        ' Accepts any line that still has more than 10 characters and two or more
                        ' tokens after the title column is cut, so it usually claims the first
                        ' long line after the name.
                        If AsignarFecha_Lugar_CodPaisNacimiento(strLinea) Then
                            bFechanacimiento_lugar_paisnac = True
                            flagLineaAnalizada = True
                        End If

                    End If
                End If

                'buscamos el código del pais y número de DNI
                If Not flagLineaAnalizada Then
                    If Not buesVerdeAs Then
                        If AsignarNIE_CodPaisNac(strLinea) Then
                            buesVerdeAs = True
                            flagLineaAnalizada = True
                        End If
                    End If
                End If

                'Obtenemos el domicilio
                If Not flagLineaAnalizada Then
                    ' The first unclaimed line at index 2 or later is taken as the address without
                    ' any check of its content. It also sets buesVerdeAs, so once the address is
                    ' taken no later line is tried as the number and nationality line.
                    If Not bDomicio AndAlso iNumImagen > 1 Then
                        AsignarDomicio(strLinea)
                        bDomicio = True
                        buesVerdeAs = True
                        flagLineaAnalizada = True
                    End If
                End If

                'Obtenemos la provincia y localidad
                If Not flagLineaAnalizada Then
                    ' The next unclaimed line at index 3 or later is taken as locality and
                    ' province; the flag is set before the call, so this step runs once even when
                    ' the line is too short to parse.
                    If Not bLocalidad_Provincia AndAlso iNumImagen > 2 Then
                        bLocalidad_Provincia = True
                        asignarLocalidadProvincia(strLinea)
                    End If
                End If

                flagLineaAnalizada = False
                iNumImagen += 1
            End While
        Catch ex As Exception
        End Try

        Return resultado
    End Function
    ''' <summary>
    ''' Cuts the title column, then builds Domicilio by passing the text through
    ''' QuitarAcentosLeidosOCR, ArreglarSilabas (trimmed) and ArreglarCodigoVias, each taking the
    ''' previous output. Any text, even empty, is accepted and overwrites Domicilio.
    ''' </summary>
    Public Sub AsignarDomicio(ByVal scad As String)
        scad = Me.EliminarColumnaTitulo(scad)
        Me._DNI.Domicilio = QuitarAcentosLeidosOCR(scad)
        Me._DNI.Domicilio = ArreglarSilabas(Me._DNI.Domicilio).Trim()
        Me._DNI.Domicilio = ArreglarCodigoVias(Me._DNI.Domicilio)
    End Sub
    ''' <summary>
    ''' Returns True only when Nacion ends up non-empty, so a line that yields only a number is not
    ''' claimed, although NumerDocumentoCaraA may already be overwritten. Example: "NIE 12345678
    ''' FRANCIA" loses "NIE" to EliminarColumnaTitulo, leaving "12345678 FRANCIA" (16 characters,
    ''' two tokens), so the number is "12345678" and Nacion is "FRANCIA" after the letter and accent
    ''' fixes.
    ''' </summary>
    Private Function AsignarNIE_CodPaisNac(ByVal strcad As String) As Boolean
        Dim bNumDnibPaisNac As Boolean = False

        'eliminamos la columna del titulo
        strcad = EliminarColumnaTitulo(strcad)

        Dim arrParts As String()
        If strcad.Length > 10 Then
            ' Colons and semicolons are removed before splitting so they neither form tokens nor
            ' stick to the number.
            strcad = strcad.Replace(";", "").Replace(":", "")
            arrParts = strcad.Split(" "c)

            If arrParts.Length = 1 Then
                bNumDnibPaisNac = False
            Else
                arrParts = ModArrayOCR.LimpiarLineasNulasArray(arrParts)

                Select Case arrParts.Length

                    Case 2
                        Me._DNI.NumerDocumentoCaraA = arrParts(0)
                        Me._DNI.Nacion = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(1)))
                    Case 3

                        Me._DNI.NumerDocumentoCaraA = arrParts(0)


                        ' With three tokens the middle one is used if the Paises dictionary knows
                        ' it after cleaning, otherwise the last one; the two are never joined.
                        If Diccionarios.Paises.ExisteClave(ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(1)))) Then
                            Me._DNI.Nacion = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(1)))
                        Else
                            Me._DNI.Nacion = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(2)))
                        End If

                    ' Four or more tokens: token 0 is the number and token 1 is skipped. Every
                    ' later token that is not all digits, is longer than one character and does
                    ' not start with "NUCOIHIIGG" is appended with a space to Nacion, on top of
                    ' whatever Nacion already held; "REPUBUCA" is corrected first.
                    Case Else
                        Me._DNI.NumerDocumentoCaraA = arrParts(0)

                        For j As Integer = 2 To arrParts.GetUpperBound(0)

                            If arrParts(j) = "REPUBUCA" Then
                                arrParts(j) = "REPUBLICA"
                            End If

                            If Not arrParts(j).StartsWith("NUCOIHIIGG") AndAlso Not ModFuncionesCadenas.EsCadenaSoloNumeros(arrParts(j)) AndAlso arrParts(j).Length > 1 Then
                                Me._DNI.Nacion = Me._DNI.Nacion & " " & ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(j))).Trim()
                            End If
                        Next

                End Select

                If Not String.IsNullOrEmpty(Me._DNI.Nacion) Then
                    Me._DNI.Nacion = Me._DNI.Nacion.Replace(";", "").Replace(":", "")

                    Me._DNI.Nacion = Me._DNI.Nacion.Trim()

                    ' A lone "REINO" is completed to "REINO UNIDO"; no other country is expanded.
                    If Me._DNI.Nacion = "REINO" Then
                        Me._DNI.Nacion = "REINO UNIDO"
                    End If

                    bNumDnibPaisNac = True
                End If

                If Not String.IsNullOrEmpty(Me._DNI.NumerDocumentoCaraA) Then
                    Me._DNI.NumerDocumentoCaraA = Me._DNI.NumerDocumentoCaraA.Replace(";", "").Replace(":", "")
                    Me._DNI.NumerDocumentoCaraA = Me._DNI.NumerDocumentoCaraA.Trim()
                End If

            End If
        End If
        Return bNumDnibPaisNac
    End Function
    ''' <summary>
    ''' Lines of 10 characters or less are ignored and return False. The bracketed form "LOCALIDAD
    ''' (PROVINCIA)" is tried first: a "(" after position 0, or failing that a "&lt;", marks where
    ''' the locality ends.
    ''' </summary>
    Private Function asignarLocalidadProvincia(ByVal strcad As String) As Boolean
        Dim TieneProvincia As Boolean = False
        If strcad.Length > 10 Then
            Dim arrParts() As String
            Dim intPos As Integer = strcad.IndexOf("(")
            ' IndexOf returns -1 when the character is absent; a "(" at index 0 is also treated as
            ' absent, so the locality is never empty in this branch.
            If intPos < 1 Then intPos = strcad.IndexOf("<")
            If intPos > 0 Then
                Me._DNI.Localidad = strcad.Substring(0, intPos).Trim
                ' Example: "SEGOVIA (SEGOVIA)" has "(" at 8 and ")" at 16, so Localidad is
                ' "SEGOVIA" and Provincia is the 7 characters from index 9. Without a closing ")"
                ' after the opening mark, the province runs to the end of the line.
                Dim intFinal As Integer = strcad.IndexOf(")")
                If intFinal > intPos Then
                    If intFinal > 0 Then
                        Me._DNI.Provincia = strcad.Substring(intPos + 1, intFinal - intPos - 1).Trim
                    Else
                        Me._DNI.Provincia = strcad.Substring(intPos + 1, strcad.Length - intPos - 1).Trim
                    End If
                Else
                    Me._DNI.Provincia = strcad.Substring(intPos + 1, strcad.Length - intPos - 1).Trim
                End If

                'se ha producido un error al leer y no se ha detectado el fin del texto
                Me._DNI.Provincia = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(Me._DNI.Provincia)).Trim.Replace(";", "").Replace(":", "")


                Me._DNI.Localidad = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(Me._DNI.Localidad)).Trim.Replace(";", "").Replace(":", "")
                Return True
            Else

                ' Without a bracket, tokens are assigned by count, and the Provincias dictionary
                ' decides whether a two-word province is present. Tokens are not cleaned here, so
                ' doubled spaces produce empty tokens that count toward the length.
                arrParts = strcad.Split(" "c)
                If arrParts.Length = 1 Then
                    TieneProvincia = False
                Else
                    Select Case arrParts.Length
                        Case 2
                            Me._DNI.Localidad = arrParts(0)
                            Me._DNI.Provincia = arrParts(1)
                        Case 3
                            Me._DNI.Localidad = arrParts(0)
                            If Diccionarios.Provincias.ExisteClave(arrParts(1) & " " & arrParts(2)) Then
                                Me._DNI.Provincia = arrParts(1) & " " & arrParts(2)
                            Else
                                Me._DNI.Localidad = arrParts(0) & " " & arrParts(1)
                                Me._DNI.Provincia = arrParts(2)
                            End If
                        ' Example with four tokens "A B C D": if "C D" is a known province,
                        ' Localidad is "A B" and Provincia is "C D"; otherwise Localidad is "A B
                        ' C" and Provincia is "D".
                        Case 4
                            Me._DNI.Localidad = arrParts(0) & " " & arrParts(1)
                            If Diccionarios.Provincias.ExisteClave(arrParts(2) & " " & arrParts(3)) Then
                                Me._DNI.Provincia = arrParts(2) & " " & arrParts(3)
                            Else
                                Me._DNI.Localidad = arrParts(0) & " " & arrParts(1) & " " & arrParts(2)
                                Me._DNI.Provincia = arrParts(3)
                            End If
                        ' Five or more tokens: the province is always tokens 3 and 4 and any token
                        ' after 4 is dropped; the dictionary only decides whether token 2 joins
                        ' the locality.
                        Case Else
                            Me._DNI.Localidad = arrParts(0) & " " & arrParts(1)
                            If Diccionarios.Provincias.ExisteClave(arrParts(3) & " " & arrParts(4)) Then
                                Me._DNI.Provincia = arrParts(3) & " " & arrParts(4)
                            Else
                                Me._DNI.Localidad = arrParts(0) & " " & arrParts(1) & " " & arrParts(2)
                                Me._DNI.Provincia = arrParts(3) & " " & arrParts(4)
                            End If
                    End Select
                    TieneProvincia = True

                    Me._DNI.Provincia = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(Me._DNI.Provincia)).Trim.Replace(";", "").Replace(":", "")
                    Me._DNI.Localidad = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(Me._DNI.Localidad)).Trim.Replace(";", "").Replace(":", "")
                End If

            End If
        End If

        ' True when a province was assigned by token count, False for short or single-token lines.
        Return TieneProvincia
    End Function
    ''' <summary>
    ''' Reads the birth date, the place and the province or country of birth from one line. It
    ''' returns True for any line with more than 10 characters and at least two tokens, so it claims
    ''' most multi-token lines that reach it.
    ''' </summary>
    Private Function AsignarFecha_Lugar_CodPaisNacimiento(ByVal strcad As String) As Boolean
        Dim correcto As Boolean = False
        Dim iNumCamposFinalCad As Integer = 1

        strcad = strcad.Trim()
        strcad = EliminarColumnaTitulo(strcad)

        Dim arrParts As String()
        If strcad.Length > 10 Then

            arrParts = strcad.Split(" "c)

            arrParts = ModArrayOCR.LimpiarLineasNulasArray(arrParts)

            If arrParts.Length = 1 Then
                correcto = False
            Else

                'se puede dar el caso de que haya sólo 2 campos de lugar de nacimiento (1 digito y 2 caract)
                'y no se haya eliminado el último dígito
                arrParts = ModArrayOCR.LimpiarFinallongitud1Array(arrParts)

                'cogemos siempre los dos últimos campos para la provincia y país de nacimiento
                'si Español, hay que buscarlo en los diccionarios.
                Select Case arrParts.Length

                    Case 3

                        ' Three tokens are read by position as date, place and province, with no
                        ' dictionary check.
                        Me._DNI.FechaNacimientoCaraA = arrParts(0)
                        Me._DNI.ProvinciaNacimiento = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(2)))
                        Me._DNI.LugarNacimiento = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(1)))

                    Case Else
                        Me._DNI.LugarNacimiento = ""
                        'asignamos el primer campo a la Fecha de nacimiento sin el índice del documento
                        'puede ser una fecha o un nombre de provincio

                        If IsDate(arrParts(0)) OrElse arrParts(0).Contains("/") OrElse ModFuncionesCadenas.EsCadenaSoloNumeros(arrParts(0)) Then

                            ' The first token looks like a date. The last two tokens are tried as
                            ' one country name: if they form a Paises key, or the first of them is
                            ' "REPUBLICA", both become the province and the place is tokens 1 to
                            ' count-3. Otherwise only the last token is the province and the place
                            ' is tokens 1 to count-2. Example with "D A B C": if "B C" is a
                            ' country, the place is "A"; otherwise the place is "A B" and the
                            ' province is "C".
                            Me._DNI.FechaNacimientoCaraA = arrParts(0)
                            Dim strProvincia As String = ""

                            strProvincia = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(arrParts.GetUpperBound(0) - 1) & " " & arrParts(arrParts.GetUpperBound(0))))

                            If arrParts(arrParts.GetUpperBound(0) - 1) = "REPUBLICA" OrElse Diccionarios.Paises.ExisteClave(strProvincia) Then
                                iNumCamposFinalCad = 2
                                Me._DNI.ProvinciaNacimiento = strProvincia
                            Else
                                Me._DNI.ProvinciaNacimiento = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(arrParts.GetUpperBound(0))))
                            End If

                            For j As Integer = 1 To arrParts.GetUpperBound(0) - iNumCamposFinalCad
                                Me._DNI.LugarNacimiento = Me._DNI.LugarNacimiento & " " & ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(j)))
                            Next

                        Else
                            ' The first token is not date-like: the last token is the province and
                            ' the one before it the place. All earlier tokens are joined without
                            ' spaces and appended to whatever FechaNacimientoCaraA already held.
                            Me._DNI.ProvinciaNacimiento = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(arrParts.GetUpperBound(0))))
                            Me._DNI.LugarNacimiento = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(arrParts(arrParts.GetUpperBound(0) - 1)))

                            For j As Integer = 0 To arrParts.GetUpperBound(0) - 2
                                Me._DNI.FechaNacimientoCaraA = Me._DNI.FechaNacimientoCaraA & arrParts(j)
                            Next
                        End If
                End Select

                ' Set to True on every accepted line, whether or not the province matched the
                ' Paises dictionary.
                Me._DNI.ProvinciaNacimientoEsUnPais = True

                Me._DNI.LugarNacimiento = Me._DNI.LugarNacimiento.Trim()

                If Not String.IsNullOrEmpty(Me._DNI.FechaNacimientoCaraA) Then
                    '--------------PARCHEO PARA COREGIR FECHAS
                    Me._DNI.FechaNacimientoCaraA = ModFuncionesCadenas.ArreglarPosibleNumeroFecha(Me._DNI.FechaNacimientoCaraA)
                    ' Both date helpers run only on a non-empty value, the second on the output of
                    ' the first.
                    Me._DNI.FechaNacimientoCaraA = ModTomaDecisionesFechas.SolucionarProblemaContrabarraFechasLongitud10(Me._DNI.FechaNacimientoCaraA)
                    '--------------FIN PARCHEO PARA COREGIR FECHAS
                End If
                correcto = True
            End If
        End If
        Return correcto
    End Function
    ''' <summary>
    ''' Token 0 is normally dropped as a title. When it starts with "9B" and is longer than 4
    ''' characters, the text after "9B" is kept as the first word, so "9BXXX YYY ZZZ" gives "XXX YYY
    ''' ZZZ". Returns True only if at least one token was appended and NombrePropioBis is non-empty
    ''' afterwards.
    ''' </summary>
    Private Function AsignarNombreApellidos(ByVal strcad As String) As Boolean
        Dim bCorrecto As Boolean = False
        Dim strNomPri As String = String.Empty

        Dim arrParts As String()
        Dim iIniApell As Integer = 1

        arrParts = strcad.Split(" "c)

        If arrParts.Length = 1 Then
            bCorrecto = False
        Else

            If arrParts(0).StartsWith("9B") AndAlso arrParts(0).Length > 4 Then
                strNomPri = arrParts(0).Substring(2, arrParts(0).Length - 2)
            End If

            ' A second token that holds "/" together with non-letters, or is a single digit, is
            ' skipped as well, so the name starts at token 2.
            If arrParts(1).Contains("/") AndAlso Not ModFuncionesCadenas.EsCadenaSoloLetras(arrParts(1)) Then
                iIniApell += 1
            ElseIf arrParts(1).Length = 1 AndAlso ModFuncionesCadenas.EsCadenaSoloNumeros(arrParts(1)) Then
                iIniApell += 1
            End If

            For j As Integer = iIniApell To arrParts.GetUpperBound(0)
                strNomPri = strNomPri & " " & arrParts(j)
                bCorrecto = True
            Next

            DividirCadNombresApellidos(strNomPri.Trim())

            If String.IsNullOrEmpty(Me._DNI.NombrePropioBis) Then
                bCorrecto = False
            End If
        End If
        Return bCorrecto
    End Function
    ''' <summary>
    ''' The first name and the first surname are copied only when they are not all digits, so an
    ''' all-digit value leaves the previous one in place; the second surname is always copied.
    ''' </summary>
    Private Sub DividirCadNombresApellidos(ByVal strcad As String)
        Dim objtt As New DividirCadenaEnNombresApellidos
        objtt.DividirNombresApellidos(strcad)

        If Not ModFuncionesCadenas.EsCadenaSoloNumeros(objtt.NombrePropio) Then Me._DNI.NombrePropioBis = objtt.NombrePropio
        If Not ModFuncionesCadenas.EsCadenaSoloNumeros(objtt.PrimerApellido) Then Me._DNI.NombreApellidoPrimeroBis = objtt.PrimerApellido
        Me._DNI.NombreApellidoSegundoBis = objtt.SegundoApellido

    End Sub
    ''' <summary>
    ''' Cuts a leading label from a line, choosing how much to cut from the position of the first
    ''' space. Lines with no space, or that start with a space, come back unchanged. Example:
    ''' "NOMBRES XXX" has its first space at 7, which is more than 5, and does not start with "NIE",
    ''' so everything up to that space is cut, giving "XXX".
    ''' </summary>
    Private Function EliminarColumnaTitulo(ByVal strcad As String) As String
        Dim intPosEsp As Integer
        intPosEsp = strcad.IndexOf(" ")
        If intPosEsp <= 0 Then
            Return strcad
        End If

        ' One character before the first space: "X AAA BBB" loses its first two tokens and becomes
        ' "BBB", while "X AAA", with no second space, loses only the first character and becomes
        ' "AAA".
        If intPosEsp = 1 Then
            intPosEsp = strcad.IndexOf(" ", intPosEsp + 1)
            If intPosEsp > 0 Then
                Return strcad.Substring(intPosEsp, strcad.Length - intPosEsp).Trim
            Else
                intPosEsp = 1
                Return strcad.Substring(intPosEsp, strcad.Length - intPosEsp).Trim
            End If

        End If

        ' First space at 13: if a ":" sits at index 3, only the first four characters are cut;
        ' otherwise the whole first token is cut.
        If intPosEsp = 13 Then
            If strcad.IndexOf(":") = 3 Then
                Return strcad.Substring(4, strcad.Length - 4).Trim
            Else
                Return strcad.Substring(intPosEsp, strcad.Length - intPosEsp).Trim
            End If

        Else
            If intPosEsp > 5 Then
                ' A first token longer than five characters that starts with "NIE" loses only
                ' those three letters and keeps the rest of the token.
                If strcad.StartsWith("NIE") Then
                    Return strcad.Substring(3, strcad.Length - 3).Trim
                Else
                    Return strcad.Substring(intPosEsp, strcad.Length - intPosEsp).Trim
                End If

            Else
                ' First space at index 2 to 5: the whole first token is cut.
                Return strcad.Substring(intPosEsp, strcad.Length - intPosEsp).Trim
            End If
        End If

    End Function
End Class
