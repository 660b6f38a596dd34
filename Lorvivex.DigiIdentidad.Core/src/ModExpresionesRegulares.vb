' Pulls fields out of OCR text lines read from Spanish identity cards and classifies those lines,
' using chains of regular expressions that go from strict to permissive and stop at the first hit.
' Several functions first map letters that OCR tends to confuse with digits onto those digits, or
' hand fragments to ArreglarPosibleNumero, before matching. The module keeps no state: each call
' builds its own Regex objects, and ObtenerProvyFechaNacDniCaraB reuses ObtenerFechaNacDniCarB to
' locate the date. Most functions catch every exception and return an empty string or False
' instead.
Imports System.Text.RegularExpressions

Module ModExpresionesRegulares

    ''' <summary>
    ''' Prints every case-insensitive match of a word followed by "car", with groups 1 and 2, their
    ''' captures and positions; the sample text gives three matches: "One car", "red car", "blue
    ''' car".
    ''' </summary>
    Public Sub ejemploayuda()
        Dim text As String = "One car red car blue car"
        Dim pat As String = "(\w+)\s+(car)"
        ' Compile the regular expression.
        Dim r As New Regex(pat, RegexOptions.IgnoreCase)
        ' Match the regular expression pattern against a text string.
        Dim m As Match = r.Match(text)
        Dim matchNum As Integer = 0
        While m.Success
            matchNum = matchNum + 1
            Console.WriteLine(("Match" + matchNum.ToString))
            Dim i As Integer
            For i = 1 To 2
                Dim g As [Group] = m.Groups(i)
                Console.WriteLine(("Group" + i.ToString + "='" + g.ToString + "'"))
                Dim cc As CaptureCollection = g.Captures
                Dim j As Integer
                ' Each group here captures once per match, so this inner loop runs a single time
                ' per group.
                For j = 0 To (cc.Count - 1)
                    Dim c As [Capture] = cc(j)
                    Console.WriteLine(("Capture" + j.ToString + "='" + c.ToString + "', Position=" + c.Index.ToString))
                Next j
            Next i
            ' NextMatch resumes after the end of the previous match; the loop stops when Success
            ' turns False.
            m = m.NextMatch
        End While

    End Sub

    ''' <summary>
    ''' Returns a card number as eight digits plus a letter, or a bare nine to ten digit run, or ""
    ''' when nothing matches or an exception occurs. Five patterns are tried in order, all anchored
    ''' at the start, alternating between the raw text and the space-stripped copy in strAux.
    ''' </summary>
    Public Function ObtenerNumeroDni(ByVal strtext As String) As String
        Dim objmatch As System.Text.RegularExpressions.Match

        Dim strExp As String = ""
        Dim strPat As String
        Dim strAux As String

        strAux = strtext.Replace(" ", "")

        Try
            ' Eight digits, an optional hyphen or space, then one uppercase letter; "12345678-Z
            ' resto" yields "12345678-Z", which becomes "12345678Z" once separators are removed.
            strPat = "^(\d{8}(-| )?[A-Z])"

            Dim r As New Regex(strPat, RegexOptions.None)
            ' Try to match a single digit and letter
            objmatch = r.Match(strtext)

            If objmatch.Length > 0 Then
                strExp = objmatch.ToString()
                strExp = strExp.Replace(" ", "").Replace("-", "")
                If Len(strExp) > 9 Then
                    strExp = Right(strExp, 9)
                End If
            Else
                'Probamos una sin guiones
                strPat = "^(\d{8}?[A-Z])"
                Dim r1 As New Regex(strPat, RegexOptions.None)
                objmatch = r1.Match(strAux)
                If objmatch.Length > 0 Then
                    strExp = objmatch.ToString()
                    objmatch = objmatch.NextMatch
                Else

                    'Probamos a limpiar la cadena Y corregir las letras mal ocr interpretadas
                    strPat = "^[O|D|U|Q|S|Z|B|G|\d]{8}[-| ]?[A-Z]"
                    Dim r2 As New Regex(strPat, RegexOptions.None)
                    objmatch = r2.Match(strtext)
                    If objmatch.Length > 0 Then
                        strExp = objmatch.ToString()
                        strExp = strExp.Replace(" ", "").Replace("-", "")
                        If strExp.Length > 9 Then
                            strExp = Right(strExp, 9)
                        End If
                        ' Only the eight number characters go through ArreglarPosibleNumero; the
                        ' trailing control letter is kept as read, e.g. "1234567B-Z" becomes
                        ' ArreglarPosibleNumero("1234567B") & "Z".
                        strExp = ArreglarPosibleNumero(Left(strExp, 8)) & Right(strExp, 1)
                    Else
                        strPat = "^[O|D|Q|U|S|Z|B|G|\d]{8}[A-Z]"
                        Dim r3 As New Regex(strPat, RegexOptions.None)
                        objmatch = r3.Match(strAux)

                        If objmatch.Length > 0 Then
                            strExp = objmatch.ToString()
                            strExp = strExp.Replace(" ", "")
                            If strExp.Length > 9 Then
                                strExp = Right(strExp, 9)
                            End If
                            ' The match is exactly nine characters here, so Left(length - 1)
                            ' passes the first eight to ArreglarPosibleNumero.
                            strExp = ArreglarPosibleNumero(Left(strExp, strExp.Length - 1)) & Right(strExp, 1)
                        Else
                            ' Last resort: a greedy run of nine or ten digits at the start of the
                            ' raw text, returned without any cleanup.
                            strPat = "^(\d{9,10})"
                            Dim r4 As New Regex(strPat)
                            objmatch = r4.Match(strtext)
                            If objmatch.Length > 0 Then
                                strExp = objmatch.ToString()
                            End If
                        End If
                    End If
                End If


            End If
        Catch ex As Exception
            strExp = ""
        End Try
        Return strExp

    End Function

    ''' <summary>
    ''' Finds the issue and validity dates as eight-digit runs on a front-face line and writes them
    ''' to the ByRef outputs; returns True once any date has been assigned. Outputs are only
    ''' written, never cleared first, so callers should pass them in empty.
    ''' </summary>
    Public Function ObtenerFechasDniCarA(ByVal strtext As String, ByRef strFechaExp As String, ByRef strFechaVal As String) As Boolean
        Dim objmatch As System.Text.RegularExpressions.Match

        Dim strExp As String = ""
        Dim strPat As String
        Dim intContador As Integer = 1
        Dim lRetorno As Boolean = False
        Dim strtext2prof As Integer
        Dim intLen As Integer

        Try

            ' Label variants are folded to "EXPE" before the letter-to-digit mapping below,
            ' because mapping D to 0 first would turn "EXPED" into "EXPE0" and break these
            ' replacements.
            strExp = strtext.Replace(" ", "")
            strExp = strExp.Replace("EXPEB", "EXPED")
            strExp = strExp.Replace("EXPED", "EXPE")
            strExp = strExp.Replace("XPED", "EXPE")
            strExp = strExp.Replace("EXFED", "EXPE")
            strExp = strExp.Replace("D", "0")
            strExp = strExp.Replace("S", "5")
            strExp = strExp.Replace("Q", "0")
            strExp = strExp.Replace("Z", "2")
            strExp = strExp.Replace("B", "8")
            strExp = strExp.Replace("O", "0")
            strExp = strExp.Replace("G", "6")
            strExp = strExp.Replace("U", "0")
            strExp = strExp.Replace("M", "4")
            strExp = strExp.Replace("T", "1")

            ' (?<!^) forbids a match starting at position 0, and matches never overlap;
            ' "EXPE01012020VAL01012030" gives "01012020" as issue and "01012030" as validity.
            strPat = "(?<!^)(\d{8})"
            Dim r As New Regex(strPat, RegexOptions.None)
            objmatch = r.Match(strExp)
            ' Match.Length is never negative, so this test always passes; the While below is what
            ' skips the loop when no date was found.
            If objmatch.Length >= 0 Then

                While objmatch.Success
                    If intContador = 1 Then
                        strFechaExp = objmatch.ToString()
                        intContador = intContador + 1
                        lRetorno = True
                    Else
                        intContador = intContador + 1
                        ' A third or later date overwrites the validity date, so the last one
                        ' found wins.
                        strFechaVal = objmatch.ToString()
                        lRetorno = True
                    End If
                    objmatch = objmatch.NextMatch
                End While


            End If
            ' A counter of 2 means exactly one date was found; the code then decides whether it is
            ' the issue or the validity date from where it sits and how long the line is.
            If intContador = 2 Then
                '% Si solo tenemos un campo de Fecha probamos a obtener el otro
                intLen = strExp.IndexOf(strFechaExp)
                strtext2prof = strtext.Replace(" ", "").Length
                If strtext2prof > 15 Then
                    ' The lone date lies within the first 12 characters, so it stays as the issue
                    ' date and a validity date is searched in the raw text without spaces.
                    If intLen < 12 Then
                        'POSIBLEMENTE VALIDA
                        strPat = "(?:([VA|UAL|VAI|VAL])(\d{6,}))"
                        Dim r1 As New Regex(strPat, RegexOptions.None)
                        objmatch = r1.Match(strtext.Replace(" ", ""))
                        If objmatch.Length > 0 Then
                            strFechaVal = objmatch.ToString.Substring(1, objmatch.ToString.Length - 1)

                        Else
                            strPat = "(PERMANENTE)"
                            Dim r2 As New Regex(strPat, RegexOptions.None)
                            objmatch = r2.Match(strtext)
                            If objmatch.Length > 0 Then
                                strFechaVal = "PERMANENTE"
                            End If
                        End If
                    Else
                        ' The date sits late in the line, so it becomes the validity date and the
                        ' issue date is looked for after one of the characters E X P or pipe plus
                        ' an optional space.
                        strFechaVal = strFechaExp
                        strFechaExp = ""
                        lRetorno = True
                        strPat = "(?:([EXPE|EXP|XPE][ ]?)(\d{6,}))"
                        Dim rS As New Regex(strPat, RegexOptions.None)
                        objmatch = rS.Match(strtext)
                        If objmatch.Length > 0 Then
                            strFechaExp = objmatch.ToString.Substring(1, objmatch.ToString.Length - 1)
                        End If
                    End If
                ElseIf strtext2prof <= 14 Then
                    ' The raw line contains "EXPE", so the date already stored as issue is kept.
                    If strtext.IndexOf("EXPE") >= 0 Then
                        'Error OCR de que lo ha detectado como validez

                    Else
                        If (strtext.IndexOf("VAL") >= 0) Then
                            'Se ha equivocado
                            strFechaVal = strFechaExp
                            strFechaExp = ""
                        Else
                            '% Ahora distinguiremos por si puede ser la expedicion con la palabra EXPE intercambiando fechas

                            strExp = strFechaExp
                            strFechaExp = ""
                            strPat = "(EXPE|EXP|XPE)"
                            Dim rS2 As New Regex(strPat, RegexOptions.None)
                            objmatch = rS2.Match(strtext)
                            If objmatch.Length > 0 Then
                                strFechaExp = strExp
                            Else
                                strPat = "[VAL|UAL|VAI|VA]"
                                Dim rS3 As New Regex(strPat, RegexOptions.None)
                                objmatch = rS3.Match(strtext)
                                If objmatch.Length > 0 Then
                                    strFechaVal = strExp
                                End If
                            End If
                        End If
                    End If


                End If

            End If


        Catch ex As Exception
            ' Outputs already written before the exception are left as they are.
            lRetorno = False
        End Try

        Return lRetorno

    End Function

    ''' <summary>
    ''' Returns the first eight-digit run that does not start at position 0; failing that, the first
    ''' run of eight or more digits, spaces or pipes, with its spaces kept. "MADRID 01 01 1990" has
    ''' no eight consecutive digits, so it yields " 01 01 1990".
    ''' </summary>
    Public Function ObtenerFechaNacDniCarB(ByVal strtext As String) As String
        Dim objmatch As System.Text.RegularExpressions.Match

        Dim strExp As String = ""
        Dim strPat As String
        Try
            strPat = "(?<!^)(\d{8})"
            Dim r1 As New Regex(strPat, RegexOptions.None)
            objmatch = r1.Match(strtext)

            If objmatch.Length > 0 Then
                strExp = objmatch.ToString()
            Else
                strPat = "(?<!^)([\d| ]{8,})"
                Dim r2 As New Regex(strPat, RegexOptions.None)
                objmatch = r2.Match(strtext)
                If objmatch.Length > 0 Then
                    strExp = objmatch.ToString()
                End If
            End If
        Catch ex As Exception
            strExp = ""
        End Try
        Return strExp

    End Function
    ''' <summary>
    ''' Same idea for an electronic card face: spaces are removed and confusable letters, including
    ''' accented capitals and lowercase o and s, are mapped to digits; the date may start anywhere,
    ''' even at position 0.
    ''' </summary>
    Public Function ObtenerFechas_eDniCarA(ByVal strtext As String) As String
        Dim objmatch As System.Text.RegularExpressions.Match

        Dim strExp As String = ""
        Dim strPat As String
        Dim strTmp As String = ""

        Try
            strTmp = strtext.Replace(" ", "")

            strTmp = strTmp.Replace("D", "0")
            strTmp = strTmp.Replace("S", "5")
            strTmp = strTmp.Replace("Q", "0")
            strTmp = strTmp.Replace("Z", "2")
            strTmp = strTmp.Replace("B", "8")
            strTmp = strTmp.Replace("O", "0")
            strTmp = strTmp.Replace("G", "6")
            strTmp = strTmp.Replace("U", "0")
            strTmp = strTmp.Replace("M", "4")
            strTmp = strTmp.Replace("T", "1")

            strTmp = strTmp.Replace("Ú", "0")
            strTmp = strTmp.Replace("Ó", "6")
            strTmp = strTmp.Replace("o", "0")
            strTmp = strTmp.Replace("s", "6")


            strPat = "(\d{8})"
            Dim r1 As New Regex(strPat, RegexOptions.None)
            objmatch = r1.Match(strTmp)
            If objmatch.Length > 0 Then
                strExp = objmatch.ToString()
            Else
                ' Spaces are already gone, so this fallback only matters for runs that mix digits
                ' with pipe characters.
                strPat = "([\d| ]{8,})"
                Dim r2 As New Regex(strPat, RegexOptions.None)
                objmatch = r2.Match(strTmp)
                If objmatch.Length > 0 Then
                    strExp = objmatch.ToString()
                End If
            End If
        Catch ex As Exception
            strExp = ""
        End Try
        Return strExp
    End Function

    ''' <summary>
    ''' Splits a back-face line into the province (leading words) and the birth date, returning True
    ''' when a date part was found. strProv and strfechaNac are appended to, not reset, so callers
    ''' must pass them empty.
    ''' </summary>
    Public Function ObtenerProvyFechaNacDniCaraB(ByVal strtext As String, ByRef strProv As String, ByRef strfechaNac As String) As Boolean
        Dim strarraydefechas() As String
        Dim lRetorno As Boolean = False
        Dim strfechast As String = ""
        Dim lEncontrado As Integer
        Dim lContinuarProvincia As Boolean = True
        Dim strPosRevision As String = ""
        'Obtenemos la fecha
        strfechast = ModExpresionesRegulares.ObtenerFechaNacDniCarB(strtext)
        If strfechast <> "" Then

            lEncontrado = strtext.IndexOf(strfechast)
            If lEncontrado >= 0 Then
                ' Substring stops one character before the date so the separating space is
                ' dropped: "MADRID 01011990" finds the date at index 7 and keeps "MADRID".
                strProv = strtext.Substring(0, lEncontrado - 1).Trim
                strfechaNac = strfechast.Replace(" ", "")
                lRetorno = True
                Return lRetorno
            End If
        End If

        'Si no ha encontrado pruebo a diferenciar los espacios

        strarraydefechas = strtext.Split(" "c)
        For i As Integer = 0 To strarraydefechas.GetUpperBound(0)
            If EsCadenaSoloLetras(strarraydefechas(i)) AndAlso lContinuarProvincia <> False Then
                strProv = strProv & " " & strarraydefechas(i)
            Else
                lContinuarProvincia = False
                strfechaNac = strfechaNac & " " & strarraydefechas(i)

            End If
        Next
        'Al final comprobaremos si no tenemos fechas
        If lContinuarProvincia Then
            'Buscamos a arreglar el numero
            strPosRevision = ArreglarPosibleNumero(strtext)
            strfechast = ModExpresionesRegulares.ObtenerFechaNacDniCarB(strPosRevision)
            If strfechast <> "" Then

                lEncontrado = strPosRevision.IndexOf(strfechast)
                If lEncontrado >= 0 Then
                    strProv = strtext.Substring(0, lEncontrado - 1).Trim
                    strfechaNac = strfechast.Replace(" ", "")
                    lRetorno = True
                    Return lRetorno
                End If

            End If
            'LO VOLVEMOS A REPETIR POR LA LETRA O DIGITO
            strarraydefechas = strPosRevision.Split(" "c)
            For i As Integer = 0 To strarraydefechas.GetUpperBound(0)
                If EsCadenaSoloLetras(strarraydefechas(i)) AndAlso lContinuarProvincia <> False Then
                    strProv = strProv & " " & strarraydefechas(i)
                Else
                    lContinuarProvincia = False
                    strfechaNac = strfechaNac & " " & strarraydefechas(i)

                End If
            Next
        End If
        ' Seeing any rejected token counts as success; the gathered date tokens are joined by
        ' removing spaces, while strProv keeps its leading space.
        If Not lContinuarProvincia Then
            lRetorno = True
            strfechaNac = strfechaNac.Replace(" ", "")
        End If
        Return lRetorno
    End Function

    ''' <summary>
    ''' Heuristic for a line naming the parents or giving sex: numeric lines and lines containing
    ''' "&lt;" are rejected; a slash, a spaced I, Y or 1, or a line ending in a space plus a sex
    ''' code is accepted, e.g. "JUAN / MARIA" or "JOSE M".
    ''' </summary>
    Public Function EsLineaPadresSexo(ByVal strtext As String) As Boolean
        Dim lRetorno As Boolean = False
        Dim strPat As String
        Try
            If IsNumeric(strtext) Then
                Return False
            End If
            If strtext.Contains("<") Then
                Return False
            End If
            'Y N/ o 1/ o I/
            If strtext.IndexOf("/") >= 0 Then
                lRetorno = True
            ElseIf strtext.IndexOf(" I ") >= 0 OrElse strtext.IndexOf(" Y ") >= 0 OrElse strtext.IndexOf(" 1 ") >= 0 Then
                lRetorno = True
            Else

                strPat = "( (MF|VM|M4|F|M|V)$)"

                Dim r As New Regex(strPat, RegexOptions.None)
                If r.Match(strtext).Length > 0 Then
                    lRetorno = True
                End If
            End If

        Catch ex As Exception
            lRetorno = False
        End Try
        Return lRetorno
    End Function

    ''' <summary>
    ''' Accepts a line with a slash, or with a single I, Y, 1, pipe or slash between spaces (the
    ''' brackets form a character class), e.g. "PEDRO Y ANA"; purely numeric lines are rejected
    ''' first.
    ''' </summary>
    Public Function EsLineaPadreseDniB(ByVal strtext As String) As Boolean
        Dim lRetorno As Boolean = False
        Dim strPat As String
        Try
            If IsNumeric(strtext) Then
                Return False
            End If
            'Y N/ o 1/ o I/
            If strtext.Contains("/") OrElse strtext.Contains(" I ") Then
                lRetorno = True
            End If
            strPat = "( [I|Y|1|I|/] )"
            Dim r As New Regex(strPat, RegexOptions.None)
            If r.Match(strtext).Length > 0 Then
                lRetorno = True
            End If
        Catch ex As Exception
            lRetorno = False
        End Try
        Return lRetorno
    End Function

    ''' <summary>
    ''' Compares the line without spaces to a fixed set of sex codes, so "M F" matches as "MF"; raw
    ''' lines of three or four characters get a second chance after ArreglarInicioNombres.
    ''' </summary>
    Public Function EsLineaSexo(ByVal strcadPARAM As String) As Boolean
        Dim lRetorno As Boolean = False
        Dim strcadcorrecta As String
        Try
            strcadcorrecta = strcadPARAM.Replace(" ", "")
            If strcadcorrecta = "MF" Or strcadcorrecta = "HF" Or strcadcorrecta = "VM" Or strcadcorrecta = "VH" Or strcadcorrecta = "V" Or strcadcorrecta = "F" Or strcadcorrecta = "M4" Then
                lRetorno = True
            ElseIf strcadPARAM.Length > 2 And strcadPARAM.Length < 5 Then
                strcadcorrecta = ArreglarInicioNombres(strcadPARAM)
                strcadcorrecta = strcadcorrecta.Replace(" ", "")
                If strcadcorrecta = "MF" Or strcadcorrecta = "HF" Or strcadcorrecta = "VM" Or strcadcorrecta = "VH" Or strcadcorrecta = "V" Or strcadcorrecta = "F" Or strcadcorrecta = "M4" Then
                    lRetorno = True
                End If
            End If
        Catch ex As Exception
            lRetorno = False
        End Try
        Return lRetorno
    End Function

    ''' <summary>
    ''' Exact, case-sensitive lookup in a comma-delimited list; wrapping the token in commas stops
    ''' partial hits, so "E" is not found inside "DE", and an empty token is rejected.
    ''' </summary>
    Public Function EsArticulo(ByVal strcad As String) As Boolean
        Dim lRetorno As Boolean = False
        Dim strcaddef As String

        Try
            strcaddef = ",DE,DEL,EL,LA,LOS,LAS,Y,SAN,DOS,DA,ST,SANTA,D,"
            If strcaddef.IndexOf("," + strcad + ",") >= 0 Then
                lRetorno = True
            End If
        Catch ex As Exception
            lRetorno = False
        End Try
        Return lRetorno
    End Function

    ''' <summary>
    ''' Recognises the sex-and-nationality line of an electronic card through four checks in turn:
    ''' an anchored regex, a raw-text list, a stripped-text list used both for lookup and as a
    ''' regex, and a few fixed exceptions.
    ''' </summary>
    Public Function EsLineaSexo_eDniCaraA(ByVal strtext As String) As Boolean
        Dim lRetorno As Boolean = False
        Dim strPat As String
        Dim strTmp As String = ""
        Try

            ' Each bracket is a character class; "MESP" matches, while "F ESP" fails because the
            ' second character must be E, F or a pipe.
            strPat = "(^[M|F|H|Ñ]{1}[E|F]{1}[ |S]{1}[[P|S]{1}[[ P]?)"
            Dim r As New Regex(strPat, RegexOptions.None)
            If r.Match(strtext).Length > 0 Then
                lRetorno = True
            Else
                strPat = "|M ESP|H ESP|H ESF|H EP|F ESP|F  ESP||FE5P|M E S P|F E S P|M FSP|F FSP|M F S P|F F S P|F E5P|M E 5 P|MESP|F ES|ÑESF|M ES P|H M ESP|F EQP|HE5P|F        E 5 P| M M|ESP WW|"
                ' The input only has to occur somewhere inside the list, so fragments such as
                ' "ESP" also count.
                If strtext <> "" AndAlso strPat.IndexOf(strtext) >= 0 Then
                    lRetorno = True
                Else

                    strTmp = ArreglarDoblesEspacios(strtext)

                    strTmp = strtext.Replace(" ", "")
                    strPat = "|IESP|MESP|HESP|HESF|HEP|FESP|FESP||FE5P|MESP|FESP|MFSP|FFSP|MFSP|FFSP|FE5P|ME5P|MESP|FES|ÑESF|MESP|HMESP|FEQP|HE5P|FE5P|T1MESP|FIESFI|FESPW|M3AESPW|ESPMX|FESPMX|MESPMX|HESPMX|"
                    ' Adding "|" to the stripped text means it must end where a list entry ends,
                    ' e.g. "FESP" or "ESP".
                    If strTmp <> "" AndAlso strPat.IndexOf(strTmp & "|") >= 0 Then
                        lRetorno = True
                    Else
                        ' The same list becomes an unanchored alternation; trimming the outer
                        ' pipes and collapsing "||" removes empty alternatives, which would match
                        ' any text. Any entry appearing anywhere qualifies, so "XMESPX" matches
                        ' through "MESP".
                        Dim rS As New Regex(strPat.Trim("|"c).Replace("||", "|"), RegexOptions.None)
                        If rS.Match(strTmp).Length > 0 Then
                            lRetorno = True
                        End If
                    End If
                End If

            End If

            Dim strCompPrev As String = strtext.Replace(" ", "")
            If lRetorno = False Then
                If strCompPrev = "7HESP" OrElse strCompPrev = "14MESP" OrElse strCompPrev = "PESP" OrElse strCompPrev = "IIESP" OrElse strCompPrev = "TTESP" Then
                    lRetorno = True
                End If

            End If


        Catch ex As Exception
            lRetorno = False
        End Try

        Return lRetorno
    End Function

    ''' <summary>
    ''' Normalises a floor token: a space, P, then O, U, 0 or a pipe, then any character; the last
    ''' bracket is a character class, so "$" there is a literal dollar sign, not end of line.
    ''' Returns the input unchanged when nothing matches or an exception occurs.
    ''' </summary>
    Public Function ArreglarPiso(ByVal strtext As String) As String
        Dim objmatch As System.Text.RegularExpressions.Match
        Dim strPat As String
        Dim strRet As String = strtext
        Dim strPisoArreglado As String = ""

        Try
            strPat = "(\sP[O|U|0].[\s|$])"
            Dim rS As New Regex(strPat, RegexOptions.None)
            objmatch = rS.Match(strtext)
            If objmatch.Length > 0 Then
                'Los dos casos especiales 
                If objmatch.ToString.Trim = "PUO" Then
                    strRet = Replace(strtext, "PUO", "P06")
                ElseIf objmatch.ToString = " P0L " Then
                    strRet = Replace(strtext, " P0L ", " P04 ")
                ElseIf objmatch.ToString = " POL " Then
                    strRet = Replace(strtext, " POL ", " P04 ")
                Else
                    strPisoArreglado = objmatch.ToString.Trim
                    If strPisoArreglado = "POU" Then
                        Return strRet
                    End If
                    strPisoArreglado = "P0" & ArreglarPosibleNumero(strPisoArreglado.Substring(strPisoArreglado.Length - 1, 1))
                    ' Replace changes every occurrence of the token in the line, not just the
                    ' matched one.
                    strRet = Replace(strtext, objmatch.ToString.Trim, strPisoArreglado)
                End If
            Else
                ' Second try for a floor token ending the line, which the first pattern cannot
                ' match because it needs a character after the token.
                strPat = "(\sP[O|U|0].)$"
                Dim rP As New Regex(strPat, RegexOptions.None)
                objmatch = rP.Match(strtext)
                If objmatch.Length > 0 Then
                    If objmatch.ToString.Trim = "PUO" Then
                        strRet = Replace(strtext, "PUO", "P06")
                    ElseIf objmatch.ToString = " P0L " Then
                        strRet = Replace(strtext, " P0L ", " P04 ")
                    ElseIf objmatch.ToString = " POL " Then
                        strRet = Replace(strtext, " POL ", " P04 ")
                    Else
                        strPisoArreglado = objmatch.ToString.Trim
                        If strPisoArreglado = "POU" Then
                            Return strRet
                        End If
                        strPisoArreglado = "P0" & ArreglarPosibleNumero(strPisoArreglado.Substring(strPisoArreglado.Length - 1, 1))
                        strRet = Replace(strtext, objmatch.ToString.Trim, strPisoArreglado)
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Recognises OCR variants of articles in which D was read as O, using the same comma-delimited
    ''' lookup as EsArticulo.
    ''' </summary>
    Public Function EsCorreccionArticulo(ByVal strcad As String) As Boolean
        Dim lRetorno As Boolean = False
        Dim strcaddef As String

        Try
            strcaddef = ",OE,OEL,OOS,OA,"
            If strcaddef.IndexOf("," + strcad + ",") >= 0 Then
                lRetorno = True
            End If
        Catch ex As Exception
            lRetorno = False
        End Try
        Return lRetorno
    End Function

    ''' <summary>
    ''' "OA" passes EsCorreccionArticulo but has no mapping here, so it and any other input yield
    ''' "".
    ''' </summary>
    Public Function CorregirArticulo(ByVal strcad As String) As String
        Dim strRetorno As String = ""
        Try
            If strcad = "OEL" Then
                strRetorno = "DEL"
            End If
            If strcad = "OE" Then
                strRetorno = "DE"
            End If
            If strcad = "OOS" Then
                strRetorno = "DOS"
            End If

        Catch ex As Exception

        End Try
        Return strRetorno
    End Function

    ''' <summary>
    ''' Drops articles from a phrase: "CASA DE LA VILLA" becomes "CASA VILLA". Split() with no
    ''' arguments splits on any whitespace, so consecutive spaces give empty tokens, which
    ''' EsArticulo rejects and therefore keeps.
    ''' </summary>
    Public Function CadenasSinArticulos(ByVal strcad As String) As String
        Dim strRetorno As String = ""
        Dim strAux() As String

        Try
            'Ahora creamos un array
            strAux = strcad.Split()
            For i As Integer = 0 To strAux.GetUpperBound(0)
                If EsArticulo(strAux(i)) = False Then
                    strRetorno = strRetorno & " " & strAux(i)
                End If
            Next
            ' Trim removes the leading space added before the first kept word.
            If Not String.IsNullOrEmpty(strRetorno) Then
                strRetorno = strRetorno.Trim
            End If

        Catch ex As Exception
            'Hace nada
        End Try
        Return strRetorno
    End Function


End Module
