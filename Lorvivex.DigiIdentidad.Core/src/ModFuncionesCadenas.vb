' Cleans text read by OCR from scanned documents: array filters drop short, numeric and known-junk
' lines, strip leading noise tokens and rejoin letters read with spaces between them, while field
' helpers swap look-alike letters and digits, repair misread syllables, format dates, split and
' dictionary-correct parent names and check number formats. Most filters pass each line through
' LimpiarCaracteresRaros before the EsCadenaBasuraConocida* and spacing tests. Field fixers are
' chained, as in ArreglarNombresyApellidosCaraA, and their order matters. No state is shared;
' appending filters return Nothing when nothing survives, and column cleaners return arrays
' aligned with their input.
Imports System.Globalization
Imports System.Windows.Forms
Module ModFuncionesCadenas

    'Funciones para eliminar basura del array procedente del OCRB
    Public Function LimpiarArrayOCR_DNIB(ByVal arrOrig() As String) As String()
        Dim arrLimpio() As String = Nothing
        Dim strCad As String
        Dim ContLineas As Integer = 0

        For i As Integer = 0 To arrOrig.GetUpperBound(0)
            strCad = arrOrig(i)

            ' Rows 1 to 3 get ¡ and ! turned into slashes before LimpiarCaracteresRaros runs;
            ' afterwards that function would already have made them the digit 1. For example
            ' "12!34!56" becomes "12/34/56" here, but "12134156" on any other row.
            If i >= 1 AndAlso i <= 3 Then
                strCad = strCad.Replace("¡", "/")
                strCad = strCad.Replace("!", "/")
            End If

            strCad = LimpiarCaracteresRaros(strCad)
            ' Example: "5" and an empty line are dropped here and "AB" is kept. "123" reaches the
            ' next test and is dropped because IsNumeric accepts it, whereas "1A2" is kept.
            If strCad <> "EEE" AndAlso strCad.Length > 1 Then
                If strCad.Length < 4 Then
                    If Not IsNumeric(strCad) Then
                        ReDim Preserve arrLimpio(ContLineas)
                        arrLimpio(ContLineas) = strCad
                        ContLineas = ContLineas + 1
                    End If
                Else
                    'Es una cadena. Eliminemos los caracteres raros.
                    If EsLeidoConEspacios(strCad) Then
                        ' EsLeidoConEspacios holds when every odd position is a space, so "G A R C
                        ' I A" becomes "GARCIA"; a line with real multi-letter words fails the
                        ' test and keeps its spaces.
                        strCad = strCad.Replace(" ", "")
                    End If
                    ReDim Preserve arrLimpio(ContLineas)
                    arrLimpio(ContLineas) = strCad
                    ContLineas = ContLineas + 1

                End If
            End If
        Next

        Return arrLimpio
    End Function

    ''' <summary>
    ''' Same filter as LimpiarArrayOCR_DNIB without the row-specific slash handling, so ¡ and ! on
    ''' every row end up as the digit 1. Lines equal to "EEE" or of one character are dropped. Two-
    ''' and three-character lines are kept only when not numeric, and longer ones are kept with
    ''' letter-by-letter spacing collapsed. The result is Nothing when no line survives.
    ''' </summary>
    Public Function LimpiarArrayOCR(ByVal arrOrig() As String) As String()
        Dim arrLimpio() As String = Nothing
        Dim strCad As String
        Dim ContLineas As Integer = 0

        For i As Integer = 0 To arrOrig.GetUpperBound(0)

            strCad = LimpiarCaracteresRaros(arrOrig(i))
            If strCad <> "EEE" AndAlso strCad.Length > 1 Then
                If strCad.Length < 4 Then
                    If Not IsNumeric(strCad) Then
                        ReDim Preserve arrLimpio(ContLineas)
                        arrLimpio(ContLineas) = strCad
                        ContLineas = ContLineas + 1
                    End If
                Else
                    'Es una cadena. Eliminemos los caracteres raros.
                    If EsLeidoConEspacios(strCad) Then
                        strCad = strCad.Replace(" ", "")
                    End If
                    ReDim Preserve arrLimpio(ContLineas)
                    arrLimpio(ContLineas) = strCad
                    ContLineas = ContLineas + 1

                End If
            End If
        Next

        Return arrLimpio
    End Function

    ''' <summary>
    ''' Stricter filter built on the same cleanup. It drops lines with fewer than three non-space
    ''' characters and checks most kept lines against EsCadenaBasuraConocida, although single-token
    ''' lines containing "&lt;" bypass that list. Letter-spaced lines are rebuilt with double spaces
    ''' kept as word breaks. The result is Nothing when nothing is kept.
    ''' </summary>
    Public Function LimpiarArrayOCR_eDniB(ByVal arrOrig() As String) As String()
        Dim arrLimpio() As String = Nothing
        Dim strCad As String
        Dim ContLineas As Integer = 0

        For i As Integer = 0 To arrOrig.GetUpperBound(0)

            strCad = LimpiarCaracteresRaros(arrOrig(i))
            ' "A B" and "12" are skipped here because only two characters remain once spaces are
            ' removed.
            If strCad.Replace(" ", "").Length < 3 Then
                Continue For
            End If
            ' Only lines of exactly three characters with no spaces reach this test, since shorter
            ' ones were skipped above. Such a token is kept only if it is not numeric, not in the
            ' known-junk list and has no parenthesis at its start or end, so "(AB" and "1A)" are
            ' dropped.
            If strCad.Length < 4 Then
                If Not IsNumeric(strCad) AndAlso Not EsCadenaBasuraConocida(strCad) AndAlso Not strCad.EndsWith(")") AndAlso Not strCad.StartsWith("(") Then
                    ReDim Preserve arrLimpio(ContLineas)
                    arrLimpio(ContLineas) = strCad
                    ContLineas = ContLineas + 1
                End If
            ElseIf strCad.IndexOf(" ") <= 0 Then
                If strCad.IndexOf("<") < 0 Then
                    If EsCadenaBasuraConocida(strCad) Then
                        Continue For
                    End If
                End If
                ReDim Preserve arrLimpio(ContLineas)
                arrLimpio(ContLineas) = strCad
                ContLineas = ContLineas + 1
            Else
                'Es una cadena. Eliminemos los caracteres raros.
                If EsLeidoConEspacios(strCad) Then
                    ' Double spaces are treated as the gap between words: "G A R C I A  L O P E Z"
                    ' becomes "GARCIA_LOPEZ" after the first two steps and "GARCIA LOPEZ" after
                    ' the third. Any underscore already in the line also turns into a space.
                    strCad = strCad.Replace("  ", "_")
                    strCad = strCad.Replace(" ", "")
                    strCad = strCad.Replace("_", " ")
                End If
                'Saltamos el Po... de la primera linea
                If strCad.Length <= 5 AndAlso Not EsCadenaSoloLetras(strCad) AndAlso (strCad.StartsWith("PO") OrElse strCad.StartsWith("P0")) AndAlso IsNumeric(strCad.Substring(2, 1)) AndAlso i = 0 Then
                    Continue For
                End If
                ' Junk is checked on the space-free form, so a spaced-out reading of a listed
                ' string is dropped as well.
                If EsCadenaBasuraConocida(strCad.Replace(" ", "")) Then
                    Continue For
                End If

                ReDim Preserve arrLimpio(ContLineas)
                arrLimpio(ContLineas) = strCad
                ContLineas = ContLineas + 1

            End If
        Next

        Return arrLimpio
    End Function

    'Funcion para eliminar basura de las cadenas procedentes del OCR en la primera columna de la cara posterior
    Public Function LimpiarArrayOCRColumnaTituloDniB(ByVal arrOrig() As String) As String()
        Dim arrLimpio() As String = Nothing
        Dim arrSplit() As String = Nothing

        ReDim arrLimpio(arrOrig.GetUpperBound(0))

        For i As Integer = 0 To arrOrig.GetUpperBound(0)
            If Not IsNothing(arrOrig(i)) Then
                If arrOrig(i).IndexOf("<") >= 0 Then
                    ' A line such as "7 " followed by more than 28 characters of text containing
                    ' "<" keeps only that text. Shorter lines, and lines whose second character is
                    ' not a space, are copied untouched.
                    If arrOrig(i).Length > 30 AndAlso arrOrig(i).IndexOf(" ") = 1 AndAlso IsNumeric(arrOrig(i).Substring(0, 1)) Then
                        arrLimpio(i) = arrOrig(i).Substring(2, arrOrig(i).Length - 2).Trim
                    Else
                        arrLimpio(i) = arrOrig(i)
                    End If
                Else

                    ' A line that reads as plausible letters once slashes are ignored is kept
                    ' whole. EsCadenaCorrectaSoloLetras rejects digits and long consonant runs, so
                    ' "JUAN/MARIA" passes while "12 LUIS" does not.
                    If EsCadenaCorrectaSoloLetras(arrOrig(i).Replace("/", "")) Then
                        arrLimpio(i) = arrOrig(i)
                        Continue For
                    End If
                    'Vamos a ver si sólo hay letras al principio
                    If arrOrig(i).Length > 8 AndAlso arrOrig(i).Contains("/") Then
                        arrLimpio(i) = arrOrig(i)
                        Continue For
                    End If

                    arrSplit = arrOrig(i).Split(" ")

                    ' And binds tighter than Or here. The line is therefore kept when its first
                    ' word is letters only with at least one vowel, or when it has no space at
                    ' all. "ANA 12" is kept, while "XZ 12 LUIS" goes on to be stripped.
                    If EsCadenaSoloLetras(arrSplit(0)) AndAlso Not EsCadenaSoloLetrasConsonantes(arrSplit(0)) Or arrSplit.Length = 1 Then
                        arrLimpio(i) = arrOrig(i)
                        Continue For
                    End If

                    ' Only an empty first word, from a line that starts with a space, fails this
                    ' test, and such a line is copied unchanged.
                    If arrSplit(0).Length >= 1 OrElse IsNumeric(arrSplit(0)) Then

                        ' A lone "0" on row 3, or a lone "C" on row 3 or later, is kept as part of
                        ' the value rather than stripped as noise.
                        If i = 3 AndAlso arrSplit(0) = "0" Then
                            arrLimpio(i) = arrOrig(i)
                            Continue For
                        End If
                        If i >= 3 AndAlso arrSplit(0) = "C" Then
                            arrLimpio(i) = arrOrig(i)
                            Continue For
                        End If

                        ' A first word of four or more characters made of one digit followed by
                        ' letters loses just that digit, so "1ABCD EFG" becomes "ABCD EFG". Only
                        ' rows from 3 onward are treated this way.
                        If i >= 3 AndAlso arrSplit(0).Length >= 4 AndAlso Char.IsNumber(arrSplit(0).Substring(0, 1)) AndAlso EsCadenaSoloLetras(arrSplit(0).Substring(1, arrSplit(0).Length - 1)) Then
                            arrLimpio(i) = arrOrig(i).Substring(1, arrOrig(i).Length - 1)
                            Continue For
                        End If



                        ' Otherwise the first word is removed as noise. The remainder is split
                        ' again, and its new first word is removed too when it is numeric or
                        ' consonants only. "XZ 12 LUIS" gives "12 LUIS" and then "LUIS", while "XZ
                        ' ANA LUIS" stops at "ANA LUIS".
                        arrLimpio(i) = arrOrig(i).Substring(arrSplit(0).Length, arrOrig(i).Length - arrSplit(0).Length).Trim()

                        arrSplit = arrLimpio(i).Split(" ")
                        If Not IsNumeric(arrSplit(0)) AndAlso Not EsCadenaSoloLetrasConsonantes(arrSplit(0)) Then
                            arrLimpio(i) = arrLimpio(i)
                            Continue For
                        End If

                        arrLimpio(i) = arrLimpio(i).Substring(arrSplit(0).Length, arrLimpio(i).Length - arrSplit(0).Length).Trim
                    Else
                        arrLimpio(i) = arrOrig(i)
                    End If

                End If
            End If
        Next

        Return arrLimpio
    End Function

    ''' <summary>
    ''' Cleans value lines that were read alongside a separately read column of field titles,
    ''' removing title words the value OCR also picked up. intNum is a cursor into arrTitulos. It
    ''' moves forward as titles match and may jump ahead when a later title matches instead. The
    ''' output is aligned with arrOrig. Both arrays must be non-empty, and lines and titles are used
    ''' without null checks.
    ''' </summary>
    Public Function LimpiarArrayOCRColumnaTituloDobleOCRDniB(ByVal arrOrig() As String, ByVal arrTitulos() As String) As String()
        Dim arrLimpio() As String = Nothing
        Dim arrSplit() As String = Nothing
        Dim intNum As Integer = 0
        Dim bHaEncontrado As Boolean = False

        ReDim arrLimpio(arrOrig.GetUpperBound(0))

        intNum = 0
        bHaEncontrado = False

        For i As Integer = 0 To arrOrig.GetUpperBound(0)
            bHaEncontrado = False
            ' Lines with "<" are copied as they are. The title cursor advances only when the
            ' current title also contains "<", which keeps both columns in step through that zone.
            If arrOrig(i).IndexOf("<") >= 0 Then
                arrLimpio(i) = arrOrig(i)
                If arrTitulos(intNum).IndexOf("<") >= 0 Then
                    intNum += 1
                End If
            Else
                'No hay espacios al principio, no hay nada que eliminar
                If arrOrig(i).IndexOf(" ") < 0 Then
                    arrLimpio(i) = arrOrig(i)
                Else
                    ' The first word of the current title is the anchor looked for in the value
                    ' line.
                    arrSplit = arrTitulos(intNum).Split(" ")

                    ' When the anchor is absent, later titles without "<" are scanned for any word
                    ' that occurs in the value line. The first match moves the cursor to that
                    ' title and strips it together with the words that follow it. If no later
                    ' title matches, the line is copied and the cursor stays where it is.
                    If arrOrig(i).IndexOf(arrSplit(0)) < 0 Then
                        arrLimpio(i) = arrOrig(i)

                        For r As Integer = intNum + 1 To arrTitulos.GetUpperBound(0)
                            If arrTitulos(r).IndexOf("<") < 0 Then
                                arrSplit = arrTitulos(r).Split(" ")
                                For j As Integer = 0 To arrSplit.GetUpperBound(0)
                                    ' A title word found after the first character is deleted
                                    ' along with every later word of the same title. Past index 1
                                    ' the preceding space goes too; at index 0 or 1 it stays.
                                    ' Replace removes every occurrence, so a title word that also
                                    ' appears inside the value is removed there as well.
                                    If arrSplit(j).Trim.Length > 0 AndAlso arrOrig(i).IndexOf(arrSplit(j)) > 0 Then
                                        arrLimpio(i) = arrOrig(i)
                                        'Limpiar los titulos siguientes que contengan la misma cadena de respuesta
                                        For k As Integer = j To arrSplit.GetUpperBound(0)
                                            If arrSplit(k).Trim.Length > 0 Then
                                                If arrLimpio(i).IndexOf(arrSplit(k)) > 1 Then
                                                    arrLimpio(i) = arrLimpio(i).Replace(" " & arrSplit(k), "")
                                                ElseIf arrLimpio(i).IndexOf(arrSplit(k)) >= 0 Then
                                                    arrLimpio(i) = arrLimpio(i).Replace(arrSplit(k), "")
                                                End If
                                            End If
                                        Next

                                        intNum = r
                                        bHaEncontrado = True
                                        Exit For
                                    ElseIf arrSplit(j).Trim.Length > 0 AndAlso arrOrig(i).IndexOf(arrSplit(j)) = 0 Then
                                        arrLimpio(i) = arrOrig(i).Substring(arrSplit(j).Length, arrOrig(i).Length - arrSplit(j).Length).Trim

                                        'Si se sobreecribe la referencia, el array queda doblado y hay que sobreescribirlo
                                        For k As Integer = j + 1 To arrSplit.GetUpperBound(0)
                                            If arrSplit(k).Trim.Length > 0 AndAlso arrLimpio(i).IndexOf(arrSplit(k)) >= 0 Then
                                                arrLimpio(i) = arrLimpio(i).Replace(" " & arrSplit(k), "")
                                            End If
                                        Next

                                        intNum = r
                                        bHaEncontrado = True
                                        Exit For
                                    End If

                                Next
                                ' After a match, a leftover first token that is not letters
                                ' (slashes ignored) is removed as noise, but only when something
                                ' follows it. The Exit For then ends the scan of later titles.
                                If bHaEncontrado Then
                                    arrSplit = arrLimpio(i).Split(" ")
                                    If Not EsCadenaSoloLetras(arrSplit(0).Replace("/", "")) AndAlso arrSplit.GetUpperBound(0) > 0 Then
                                        arrLimpio(i) = arrLimpio(i).Substring(arrSplit(0).Length, arrLimpio(i).Length - arrSplit(0).Length).Trim
                                    End If
                                    bHaEncontrado = False
                                    Exit For
                                End If
                            End If
                        Next
                    Else
                        ' When the anchor is found but not at the start, every title word is
                        ' deleted together with its leading space. Title "NOMBRE" and value "X
                        ' NOMBRE LUIS" give "X LUIS", and the cursor moves to the next title.
                        If arrOrig(i).IndexOf(arrSplit(0)) > 0 Then
                            arrLimpio(i) = arrOrig(i)
                            For k As Integer = 0 To arrSplit.GetUpperBound(0)
                                If arrLimpio(i).IndexOf(arrSplit(k)) >= 0 Then
                                    arrLimpio(i) = arrLimpio(i).Replace(" " & arrSplit(k), "")
                                End If
                            Next
                            intNum += 1
                        Else
                            ' When the anchor is at the start, it is cut by its length, so title
                            ' "NOMBRE" and value "NOMBRE LUIS" give "LUIS". Any other title words
                            ' found later in the line are then deleted with their leading space,
                            ' and the cursor moves on.
                            arrLimpio(i) = arrOrig(i).Substring(arrSplit(0).Length, arrOrig(i).Length - arrSplit(0).Length).Trim
                            For k As Integer = 1 To arrSplit.GetUpperBound(0)
                                If arrSplit(k).Trim.Length > 0 AndAlso arrLimpio(i).IndexOf(arrSplit(k)) >= 0 Then
                                    arrLimpio(i) = arrLimpio(i).Replace(" " & arrSplit(k), "")
                                End If
                            Next
                            intNum += 1
                        End If
                    End If
                End If
            End If
            ' Once every title has been used, the remaining value lines are copied unchanged.
            ' Leaving the loop here also keeps arrTitulos(intNum) from being read past its last
            ' index on the next pass.
            If intNum > arrTitulos.GetUpperBound(0) Then
                For r As Integer = i + 1 To arrOrig.GetUpperBound(0)
                    arrLimpio(r) = arrOrig(r)
                Next
                Exit For
            End If
        Next

        Return arrLimpio
    End Function

    ''' <summary>
    ''' Returns True when the text reads as single characters separated by spaces. Double spaces are
    ''' collapsed first in a single pass, so three spaces become two. Every odd position must then
    ''' be a space: "A B C" and "A  B" give True, "AB C" gives False, and anything under two
    ''' characters gives False.
    ''' </summary>
    Public Function EsLeidoConEspacios(ByVal strcad As String) As Boolean
        If strcad.Length < 2 Then Return False

        strcad = strcad.Replace("  ", " ")
        For i As Integer = 1 To strcad.Length Step 2
            If i < strcad.Length AndAlso strcad(i) <> Chr(32) Then
                Return False
            End If

        Next

        Return True
    End Function

    ''' <summary>
    ''' Splits on single spaces and counts tokens of one or two characters as short and longer ones
    ''' as words; empty tokens from double spaces count as neither. True needs more than two short
    ''' tokens and no more words than short tokens. "J U A N LUIS" (four short, one word) gives
    ''' True, and "ANA LUIS" gives False.
    ''' </summary>
    Public Function EsLeidoConEspaciosIntercalados(ByVal strcad As String) As Boolean
        Dim intCont As Integer = 0
        Dim intContLetras As Integer = 0

        If strcad.Length < 2 Then
            Return False
        Else
            Dim arrCad As String() = strcad.Split(Chr(32))

            For i As Integer = 0 To arrCad.GetUpperBound(0)
                If arrCad(i).Length = 1 OrElse arrCad(i).Length = 2 Then
                    intCont += 1
                ElseIf arrCad(i).Length > 2 Then
                    intContLetras += 1
                End If

            Next

            If intCont > 2 AndAlso intContLetras <= intCont Then
                Return True
            Else
                Return False
            End If
        End If

    End Function


    ''' <summary>
    ''' Deletes the listed tokens only where a space sits on both sides, so the first and last words
    ''' are never touched: "12 E3 34 56" becomes "12 34 56". Two such tokens in a row share a space,
    ''' so only the first goes: "1 E E 2" gives "1 E 2".
    ''' </summary>
    Public Function LimpiarTituloFechaNacDniB(ByVal strcad As String) As String
        Return strcad.Trim.Replace(" E35 ", " ").Replace(" E3 ", " ").Replace(" EL ", " ").Replace(" AL ", " ").Replace(" E ", " ").Trim

    End Function


    ''' <summary>
    ''' Same token stripping with its own token list, so "ANA 55 LUIS" becomes "ANA LUIS".
    ''' </summary>
    Public Function LimpiarTituloPadresSexoDniB(ByVal strcad As String) As String
        Return strcad.Trim.Replace(" E35 ", " ").Replace(" 55 ", " ").Replace(" E ", " ").Replace(" E3 ", " ").Trim
    End Function

    ''' <summary>
    ''' Removes trailing digits from a line that is not letters only. A numeric last word is
    ''' dropped, so "LUIS / ANA 12" gives "LUIS / ANA". A last word mixing letters and other
    ''' characters is cut after its final letter ("ANA5" gives "ANA"), and one with no letters
    ''' disappears. When the last word is letters only, the text returns unchanged apart from
    ''' trimming.
    ''' </summary>
    Public Function LimpiarNumeroFinalPadres_DniB(ByVal strcad As String) As String
        Dim strRetorno As String = strcad.Trim
        Dim strCadenas() As String
        Dim strUltimoCampo As String

        If Not EsCadenaSoloLetras(strRetorno) Then
            strCadenas = strRetorno.Split(" ")
            If IsNumeric(strCadenas(strCadenas.GetUpperBound(0))) Then
                strRetorno = ""
                For i As Integer = 0 To strCadenas.GetUpperBound(0) - 1
                    strRetorno = strRetorno & strCadenas(i) & " "
                Next
            Else
                strUltimoCampo = strCadenas(strCadenas.GetUpperBound(0))
                Dim strCadena2 As String = ""
                If Not EsCadenaSoloLetras(strUltimoCampo) Then
                    For i As Integer = strUltimoCampo.Length - 1 To 0 Step -1
                        If Char.IsLetter(strUltimoCampo(i)) Then
                            strCadena2 = strUltimoCampo.Substring(0, i + 1)
                            Exit For
                        End If
                    Next
                    strRetorno = ""
                    For i As Integer = 0 To strCadenas.GetUpperBound(0) - 1
                        strRetorno = strRetorno & strCadenas(i) & " "
                    Next
                    strRetorno &= strCadena2
                End If
            End If

        End If
        Return strRetorno.Trim

    End Function

    ''' <summary>
    ''' Order matters. " E} " and " E? " become a space before the lone ? and } are removed, and
    ''' "7?" becomes a space before ? is stripped. ¡ and ! become the digit 1, so "12!05?" gives
    ''' "12105". The result is trimmed, so no cleaned line starts with a space.
    ''' </summary>
    Public Function LimpiarCaracteresRaros(ByVal strcad As String) As String
        Return strcad.Trim.Replace(" E} ", " ").Replace(" E? ", " ").Replace("7?", " ").Replace("?", "").Replace("¿", "").Replace("¡", "1").Replace("!", "1").Replace("}", "").Trim
    End Function

    'Arreglar numero con letras habituales por numeros
    Public Function ArreglarPosibleNumero(ByVal strcad As String) As String
        Return strcad.Replace("D", "0").Replace("S", "5").Replace("Q", "0").Replace("Z", "2").Replace("B", "8").Replace("O", "0").Replace("Ò", "0").Replace("Ó", "6").Replace("Ú", "0").Replace("Ù", "0").Replace("G", "0").Replace("U", "0").Replace("I", "1").Replace("T", "7").Replace("E", "2").Replace("A", "1").Replace("J", "1").Replace("C", "0").Replace("Í", "1").Replace("/", "7").Replace("L", "1").Replace("J", "7").Trim
    End Function

    ''' <summary>
    ''' Same letter-to-digit mapping as ArreglarPosibleNumero except that "/" is left alone, so
    ''' separators survive: "O1/O2/O3" gives "01/02/03".
    ''' </summary>
    Public Function ArreglarPosibleNumeroFecha(ByVal strcad As String) As String
        Return strcad.Replace("D", "0").Replace("S", "5").Replace("Q", "0").Replace("Z", "2").Replace("B", "8").Replace("O", "0").Replace("Ò", "0").Replace("Ó", "6").Replace("Ú", "0").Replace("Ù", "0").Replace("G", "0").Replace("U", "0").Replace("I", "1").Replace("T", "7").Replace("E", "2").Replace("A", "1").Replace("J", "1").Replace("C", "0").Replace("Í", "1").Replace("L", "1").Replace("J", "7").Trim
    End Function

    ''' <summary>
    ''' "CH" is parked as "C_" so that only an H outside that pair becomes M: "HARIA" gives "MARIA"
    ''' while "CHELO" stays "CHELO". An input that already holds "C_" comes back with "CH" in its
    ''' place.
    ''' </summary>
    Public Function Cambiar_H_por_M(ByVal strcad As String) As String
        Return strcad.Replace("CH", "C_").Replace("H", "M").Replace("C_", "CH")
    End Function

    'Arreglar letra con numeros habituales por letras
    Public Function ArreglarPosibleLetras(ByVal strcad As String) As String
        If EsCadenaSoloLetras(strcad) Then
            Return strcad
        Else
            Return strcad.Replace("0", "O").Replace("5", "S").Replace("3", "S").Replace("2", "Z").Replace("8", "B").Replace("9", "Q").Replace("6", "G").Replace("1", "I").Replace("7", "T").Replace("4", "J").Replace("(", "C").Trim

        End If

    End Function

    ''' <summary>
    ''' Chains fixes for known misread words and syllables. The first three run before
    ''' ArreglarQporO, so "MQRIA" is fixed to "MARIA" rather than turned into "MORIA"; the rest run
    ''' on its output. The numeral replacements go from longest to shortest, so "X111" becomes
    ''' "XIII" and not "XI11". strcad is untyped, and CStr converts the first result before
    ''' ArreglarQporO gets it.
    ''' </summary>
    Public Function ArreglarSilabas(ByVal strcad) As String
        Return ArreglarQporO(CStr(strcad.Replace("MQRIA", "MARIA")).Replace("MARI A ", "MARIA ").Replace(" DONA ", " DOÑA ")).Replace("P1S0", "PISO ").Replace("CIUE", "QUE").Replace("HADRID", "MADRID").Replace("HURCIA", "MURCIA").Replace("PALHA", "PALMA").Replace("HARIA", "MARIA").Replace("NARIA", "MARIA").Replace("IARIA ", "MARIA ").Replace(" IARIA", " MARIA").Replace("HAYOR", "MAYOR").Replace("CARHEN", "CARMEN").Replace("HANUEL", "MANUEL").Replace("FGN", "FON").Replace("X111", "XIII").Replace("X11", "XII").Replace("X1", "XI").Replace(" DFL ", " DEL ").Replace(" DLL ", " DEL ").Replace(" DFI ", " DEL ").Replace(" DF ", " DE ").Replace(" OE ", " DE ").Replace(" DEI ", " DEL ").Replace("(IE", "CE").Trim

    End Function

    ''' <summary>
    ''' Decides whether a line looks like an address. A leading "C " with no slash means yes. With
    ''' bComprobarPadres, a line made only of letters and slashes after its first character, such as
    ''' "LUIS/ANA", means no. Otherwise misread street-type abbreviations are normalised. IZDA, DCHA
    ''' or the "P0" rule below also mean yes, and anything else is decided by
    ''' Class_Direccion.EsDireccionPorEmpezarCodigVia on the normalised text.
    ''' </summary>
    Public Function EsCadenaDomicilio(ByVal strcad As String, Optional ByVal bComprobarPadres As Boolean = True) As Boolean
        If strcad.ToString.StartsWith("C ") AndAlso Not strcad.ToString.Contains("/") Then
            Return True
        ElseIf bComprobarPadres AndAlso EsCadenaSoloLetrasConSeparadorPadres(strcad) Then
            Return False
        End If

        Dim strDom As String = strcad.Replace("PSE0", "PSEO")
        strDom = strDom.Replace("PSEU", "PSEO")
        strDom = strDom.Replace("PSED", "PSEO")
        strDom = strDom.Replace("AV0A", "AVDA")
        strDom = strDom.Replace("AVOA", "AVDA")


        ' The digit test looks at index 2 of the whole line rather than after the "P0" match, so
        ' "P03 X" qualifies here while "ABC P03" does not.
        If strDom.Contains("P0") AndAlso strDom.Length >= 3 AndAlso Char.IsNumber(strDom(2)) Then
            Return True
        End If
        If strDom.Contains("IZDA") OrElse strDom.Contains("DCHA") Then
            Return True
        End If

        Return New Class_Direccion(strDom).EsDireccionPorEmpezarCodigVia
    End Function


    ''' <summary>
    ''' Normalises the same abbreviation misreadings as EsCadenaDomicilio, then repairs the start.
    ''' "C C ", "E C " and "1 C " lose their first two characters ("E C ABC 1" gives "C ABC 1"). A
    ''' leading "0 ", "O " or "E " has its first character turned into C, and "10 " becomes "C ".
    ''' The two-token prefixes are tested first because "E C " also starts with "E ".
    ''' </summary>
    Public Function ArreglarCodigoVias(ByVal strcad) As String
        Dim strDom As String
        strDom = strcad.Replace("PSE0", "PSEO")
        strDom = strDom.Replace("PSEU", "PSEO")
        strDom = strDom.Replace("PSED", "PSEO")
        strDom = strDom.Replace("AV0A", "AVDA")
        strDom = strDom.Replace("AVOA", "AVDA")

        If strDom.StartsWith("C C ") OrElse strDom.StartsWith("E C ") OrElse strDom.StartsWith("1 C ") Then
            strDom = strDom.Substring(2, strDom.Length - 2)
        ElseIf strDom.StartsWith("0 ") OrElse strDom.StartsWith("O ") OrElse strDom.StartsWith("E ") Then
            strDom = "C" & strDom.Substring(1, strDom.Length - 1)
        ElseIf strDom.StartsWith("10 ") Then
            strDom = "C" & strDom.Substring(2, strDom.Length - 2)
        End If
        Return strDom.Trim

    End Function


    ''' <summary>
    ''' Removes noise before a name. When the first space is at index 1 and the next space is not at
    ''' index 3, the one-character token is dropped, and a following "1 " as well: "X LUIS" gives
    ''' "LUIS", while "A B LUIS" keeps its letter-by-letter start. Otherwise the trimmed text loses
    ''' one listed two-character prefix ("I1LUIS" gives "LUIS") or a leading ¿.
    ''' </summary>
    Public Function ArreglarInicioNombres(ByVal strcad As String) As String
        If strcad.IndexOf(" ") = 1 Then

            If strcad.IndexOf(" ", 2) <> 3 Then
                ArreglarInicioNombres = strcad.Substring(2, strcad.Length - 2).Trim
                If ArreglarInicioNombres.StartsWith("1 ") Then ArreglarInicioNombres = ArreglarInicioNombres.Substring(2, ArreglarInicioNombres.Length - 2).Trim()
            Else
                ArreglarInicioNombres = strcad.Trim
            End If

        Else

            strcad = strcad.Trim
            If strcad.StartsWith("I1") OrElse strcad.StartsWith("II") OrElse strcad.StartsWith("11") OrElse strcad.StartsWith("2 ") OrElse strcad.StartsWith("I.") OrElse strcad.StartsWith("1.") OrElse strcad.StartsWith("2.") OrElse strcad.StartsWith("Z.") OrElse strcad.StartsWith("E.") OrElse strcad.StartsWith("7.") OrElse strcad.StartsWith("N1") OrElse strcad.StartsWith("1R") OrElse strcad.StartsWith("M1") OrElse strcad.StartsWith("W/") Then
                Return strcad.Substring(2, strcad.Length - 2).Trim
            ElseIf strcad.StartsWith("¿") Then
                ArreglarInicioNombres = strcad.Substring(1, strcad.Length - 1).Trim
            Else
                ArreglarInicioNombres = strcad
            End If

        End If
        Return ArreglarInicioNombres.Trim
    End Function


    ''' <summary>
    ''' The order of these steps matters. Prefix noise is removed while it still contains digits,
    ''' because ArreglarPosibleLetras would otherwise turn "N1" into "NI" and the prefix list would
    ''' no longer match. Then accents are folded and double spaces become word breaks. A
    ''' letter-spaced line loses all its spaces and syllables are repaired. A trailing Q becomes O,
    ''' a few whole-line labels are blanked, and leftover double spaces collapse. Null or empty
    ''' input is returned as is.
    ''' </summary>
    Public Function ArreglarNombresyApellidosCaraA(ByVal strcad As String) As String

        'Los padres originalmente no tenian espacios.
        'Quitamos los espacios y guardamos el resto de padres, que vienen intercalados con espacios.
        If String.IsNullOrEmpty(strcad) Then Return strcad
        strcad = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(ArreglarInicioNombres(strcad))).Trim


        strcad = ArreglarDoblesEspacios(strcad)

        If EsDomiclioPadresLeidoConEspacios(strcad) Then
            strcad = strcad.Replace(" ", "")
        End If

        strcad = ArreglarSilabas(strcad)

        If strcad.EndsWith("Q") Then
            strcad = strcad.Substring(0, strcad.Length - 1) & "O"
        End If

        If strcad = "EXP" OrElse strcad = "IDESP" OrElse strcad = "IOISP" OrElse strcad = "DESP" Then
            strcad = ""
        End If

        strcad = strcad.Replace("  ", " ")
        Return strcad
    End Function

    ''' <summary>
    ''' Lighter version of the same chain with no prefix stripping; double spaces become word breaks
    ''' only when EsDomiclioPadresLeidoConEspacios sees a letter-spaced line. Finally a
    ''' one-character last word is dropped unless it is "I": "ANA LUIS X" gives "ANA LUIS", while
    ''' "LUIS I" is kept.
    ''' </summary>
    Public Function ArreglarNombresyApellidosOCRB(ByVal strcad As String) As String

        If String.IsNullOrEmpty(strcad) Then Return strcad
        strcad = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(strcad)).Trim

        If EsDomiclioPadresLeidoConEspacios(strcad) Then
            strcad = ArreglarDoblesEspacios(strcad)
        End If

        strcad = ArreglarSilabas(strcad)

        strcad = strcad.Replace("  ", " ")

        If strcad.Length > 2 AndAlso strcad(strcad.Length - 2) = " " AndAlso strcad(strcad.Length - 1) <> "I" Then
            strcad = strcad.Substring(0, strcad.Length - 2)
        End If

        Return strcad
    End Function

    ''' <summary>
    ''' Drops a leading one-character token when it is a consonant or a digit: "B ABC" and "7 ABC"
    ''' give "ABC", while "A ABC" is kept because A is a vowel. And and Or do not short-circuit, so
    ''' strcad(0) is read even when there is no space, and an empty string raises.
    ''' </summary>
    Public Function ArreglarInicioLocyProvincia(ByVal strcad As String) As String
        If (strcad.IndexOf(" ") = 1 And (EsCadenaSoloLetrasConsonantes(strcad(0)) Or Char.IsDigit(strcad(0)))) Then
            ArreglarInicioLocyProvincia = strcad.Substring(2, strcad.Length - 2)
        Else
            ArreglarInicioLocyProvincia = strcad
        End If

        Return ArreglarInicioLocyProvincia.Trim
    End Function

    ''' <summary>
    ''' Drops a leading one- or two-digit token: "7 SEVILLA" gives "SEVILLA" and "28 SEVILLA" gives
    ''' "SEVILLA". And evaluates both operands, so the input needs at least two characters; shorter
    ''' text raises in strcad(0) or Substring(0, 2).
    ''' </summary>
    Public Function ArreglarInicioNumeroLocyProvincia(ByVal strcad As String) As String
        Dim intNum As Integer = strcad.IndexOf(" ")

        'Esto es para borrar basura.
        If intNum = 1 And Char.IsDigit(strcad(0)) Then
            ArreglarInicioNumeroLocyProvincia = strcad.Substring(2, strcad.Length - 2)
        ElseIf intNum = 2 And EsCadenaSoloNumeros(strcad.Substring(0, 2)) Then
            ArreglarInicioNumeroLocyProvincia = strcad.Substring(3, strcad.Length - 3)
        Else
            ArreglarInicioNumeroLocyProvincia = strcad
        End If

        Return ArreglarInicioNumeroLocyProvincia.Trim
    End Function

    ''' <summary>
    ''' Same shape as ArreglarInicioNumeroLocyProvincia, but a two-character first token is removed
    ''' when it is letters: "AB 12/34/56" gives "12/34/56". The same two-character minimum applies.
    ''' </summary>
    Public Function ArreglarInicioFechaExpedicionePermisoResidencia(ByVal strcad As String) As String
        Dim intNum As Integer = strcad.IndexOf(" ")

        'Esto es para borrar basura.
        If intNum = 1 And Char.IsDigit(strcad(0)) Then
            ArreglarInicioFechaExpedicionePermisoResidencia = strcad.Substring(2, strcad.Length - 2)
        ElseIf intNum = 2 And EsCadenaSoloLetras(strcad.Substring(0, 2)) Then
            ArreglarInicioFechaExpedicionePermisoResidencia = strcad.Substring(3, strcad.Length - 3)
        Else
            ArreglarInicioFechaExpedicionePermisoResidencia = strcad
        End If

        Return ArreglarInicioFechaExpedicionePermisoResidencia.Trim
    End Function

    ''' <summary>
    ''' Drops any one-character first token, whatever it is: "X 12/34/56" gives "12/34/56".
    ''' </summary>
    Public Function ArreglarInicioFechayProvinciaExpedicon(ByVal strcad As String) As String
        If strcad.IndexOf(" ") = 1 Then
            ArreglarInicioFechayProvinciaExpedicon = strcad.Substring(2, strcad.Length - 2).Trim
        Else

            ArreglarInicioFechayProvinciaExpedicon = strcad
        End If

        Return ArreglarInicioFechayProvinciaExpedicon.Trim
    End Function
    ''' <summary>
    ''' Spaces, carriage returns and line feeds are ignored, and any other non-letter gives False.
    ''' Char.IsLetter accepts accented letters and Ñ. Null or empty gives False, but a string of
    ''' only spaces gives True because nothing is left to test.
    ''' </summary>
    Public Function EsCadenaSoloLetras(ByVal strcad As String) As Boolean
        If String.IsNullOrEmpty(strcad) Then Return False

        strcad = strcad.Replace(Chr(32), "")
        For i As Integer = 0 To strcad.Length - 1
            If Not Char.IsLetter(strcad, i) AndAlso strcad.Substring(i, 1) <> Chr(Keys.Return) AndAlso strcad.Substring(i, 1) <> Chr(Keys.LineFeed) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Spaces are removed first. Any non-letter, or any of the uppercase accented vowels Ú, Ó, É, Í
    ''' and Á, gives False, while Ñ and lowercase accented letters pass. An empty or all-space
    ''' string gives True.
    ''' </summary>
    Public Function EsCadenaSoloLetrasSinAcentos(ByVal strcad As String) As Boolean
        strcad = strcad.Replace(" ", "")
        Dim strCar As Char
        For i As Integer = 0 To strcad.Length - 1
            strCar = strcad(i)
            If Not Char.IsLetter(strcad, i) OrElse strCar = "Ú" OrElse strCar = "Ó" OrElse strCar = "É" OrElse strCar = "Í" OrElse strCar = "Á" Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' True when no character is lowercase; digits and symbols do not count against it.
    ''' </summary>
    Public Function EsCadenaConLetrasSoloMayusculas(ByVal strcad As String) As Boolean

        strcad = strcad.Replace(" ", "")

        For i As Integer = 0 To strcad.Length - 1
            If Char.IsLower(strcad(i)) Then Return False
        Next

        Return True
    End Function

    ''' <summary>
    ''' The loop starts at index 1, so the first character may be uppercase: "Luis" gives True and
    ''' "LUis" gives False.
    ''' </summary>
    Public Function EsCadenaConLetrasSoloMinusculas(ByVal strcad As String) As Boolean

        strcad = strcad.Replace(" ", "")

        For i As Integer = 1 To strcad.Length - 1
            If Char.IsUpper(strcad(i)) Then Return False
        Next

        Return True
    End Function

    ''' <summary>
    ''' Checks from index 1, with spaces removed, that every character is a letter or "/", so a
    ''' stray first character is tolerated: "1LUIS/ANA" gives True.
    ''' </summary>
    Public Function EsCadenaSoloLetrasConSeparadorPadres(ByVal strcad As String) As Boolean
        strcad = strcad.Replace(Chr(32), "")
        For i As Integer = 1 To strcad.Length - 1
            If Not Char.IsLetter(strcad, i) AndAlso strcad(i) <> "/" Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' A line counts as a valid name only when it is not known junk, passes the consonant-run
    ''' plausibility test, is letters only and is not recognised by EsLineaSexo_eDniCaraA.
    ''' </summary>
    Public Function EsCadenaSoloLetrasNombresValidos(ByVal strLinea As String) As Boolean
        If EsCadenaBasuraConocida(strLinea) Then
            Return False
        End If
        'No es una cadena correcta
        If Not EsCadenaCorrectaSoloLetras(strLinea) Then
            Return False
        End If

        If Not EsCadenaSoloLetras(strLinea) OrElse EsLineaSexo_eDniCaraA(strLinea) Then
            Return False

        End If

        Return True
    End Function

    ''' <summary>
    ''' Plausibility test for OCR words. Only letters, spaces, CR and LF are allowed, and consonant
    ''' runs within a word are limited. A, E, I, O, Ó, U, Ú, H and Y reset the count; every other
    ''' letter, Í, É and Á included, adds to it. Three in a row pass only as NDR, MBR, MPR or STR
    ''' followed by a vowel, so "ANDRES" passes. Three at the end of the text or four anywhere fail,
    ''' so "ERNST" fails.
    ''' </summary>
    Public Function EsCadenaCorrectaSoloLetras(ByVal strcad As String) As Boolean

        Dim ch As Char
        Dim ContLetrasSeguidas As Integer = 0

        'Si encontramos HH hay indicios de que es una aspa de la cara posterior, y por lo tanto no es una linea correcta.
        If strcad.Contains("HH ") Then Return False

        'Si hemos encontrado NDR entonces será valida la linea la letra siguiente que sea A, E, I, O, U
        For i As Integer = 0 To strcad.Length - 1
            ch = strcad(i)

            If ch.ToString = Chr(32) OrElse ch.ToString = Chr(Keys.Return) OrElse ch.ToString = Chr(Keys.LineFeed) Then
                ContLetrasSeguidas = 0
                Continue For
            End If

            If Not Char.IsLetter(ch) Then
                Return False

            End If

            If Not (ch.ToString = "A" Or ch.ToString = "E" Or ch.ToString = "I" Or ch.ToString = "O" Or ch.ToString = "Ó" Or ch.ToString = "Ó" Or ch.ToString = "U" Or ch.ToString = "Ú" Or ch.ToString = "H" Or ch.ToString = "Y" Or ch.ToString = " ") Then
                ContLetrasSeguidas += 1
            Else
                ContLetrasSeguidas = 0
            End If

            If ContLetrasSeguidas = 3 Then
                ' Substring(i - 2, 3) is always in range here, because three counted letters end
                ' at index i.
                If strcad.Substring(i - 2, 3) = "NDR" Or strcad.Substring(i - 2, 3) = "MBR" Or strcad.Substring(i - 2, 3) = "MPR" Or strcad.Substring(i - 2, 3) = "STR" Then
                    If i < strcad.Length - 1 AndAlso (strcad(i + 1) = "A" Or strcad(i + 1) = "E" Or strcad(i + 1) = "I" Or strcad(i + 1) = "Í" Or strcad(i + 1) = "O" Or strcad(i + 1) = "Ó" Or strcad(i + 1) = "Ó" Or strcad(i + 1) = "U" Or strcad(i + 1) = "Ú") Then
                        ContLetrasSeguidas = 0
                        Continue For
                    Else
                        Return False
                    End If
                ElseIf i = strcad.Length - 1 Then
                    Return False
                End If
            End If

            If ContLetrasSeguidas = 4 Then
                Return False
            End If

        Next

        Return True
    End Function

    'Función que devuelve true si encuentra 4 vocales seguidas en esa cadena(sin considerar espacios)
    Public Function EsCadenaNoValidaVariasVocalesSeguidas(ByVal strcad As String) As Boolean
        Dim ch As Char
        Dim ContLetrasSeguidas As Integer = 0
        Dim iNumVocales As Integer = 4

        'recorremos cada caracter y comprobamos que sea una vocal válida
        For i As Integer = 0 To strcad.Length - 1
            ch = strcad(i)

            If ch.ToString = Chr(32) OrElse ch.ToString = Chr(Keys.Return) OrElse ch.ToString = Chr(Keys.LineFeed) Then
                ContLetrasSeguidas = 0
                Continue For
            End If

            If ch.ToString = "A" OrElse ch.ToString = "E" OrElse ch.ToString = "I" OrElse ch.ToString = "O" OrElse ch.ToString = "Ó" OrElse ch.ToString = "Ó" OrElse ch.ToString = "U" OrElse ch.ToString = "Ú" Then
                ContLetrasSeguidas += 1
            Else
                ContLetrasSeguidas = 0
            End If

            If ContLetrasSeguidas = iNumVocales Then
                Return True
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' True when the text, with spaces removed, is made of letters and contains none of the
    ''' uppercase vowels A, E, I, O or U; IndexOfAny receives the string as its characters.
    ''' Lowercase and accented vowels are not treated as vowels. Any digit or symbol gives False,
    ''' and an empty or all-space string gives True. The cleaners above strip first tokens that pass
    ''' this test, such as "XZ".
    ''' </summary>
    Public Function EsCadenaSoloLetrasConsonantes(ByVal strcad As String) As Boolean
        strcad = strcad.Replace(Chr(32), "")
        If strcad.IndexOfAny("AEIOU") >= 0 Then
            Return False
        Else
            For i As Integer = 0 To strcad.Length - 1
                If Not Char.IsLetter(strcad, i) Then
                    Return False
                End If
            Next

            Return True
        End If
    End Function


    'Función para saber si una línea empieza por texto y tal vez ruido
    Public Function EsCadenaSoloLetrasconSuciedadAlInicio(ByVal strcad As String, Optional ByVal DevolverCadenaEntrada As Boolean = False) As String
        Dim strSalida As String = ""
        Dim intCont As Integer
        Dim arrWords() As String = Nothing

        Dim strBackup As String = strcad

        Try
            If strcad.Length > 4 Then
                If strcad.StartsWith("Q   ") OrElse strcad.StartsWith("QI  ") Then
                    strcad = strcad.Substring(4, strcad.Length - 4).Trim
                End If
            End If

            strcad = ArreglarEspaciosIntercalados(strcad)
            If EsCadenaSoloLetras(strcad) Then

                'Si hay ruido, suele ser una letra. Hemos encontrado muchas líneas correctas que para el ruido
                'Buscamos el primer espacio
                intCont = strcad.IndexOf(" ", 0)
                ' A first word of two or more letters is dropped when it is consonants only ("XZ
                ' LUIS" gives "LUIS") or fails EsCadenaSoloLetrasNombresValidos; otherwise the
                ' whole line is returned. That check can call back into this function through
                ' EsCadenaBasuraConocida, each time on a shorter word, so the recursion ends.
                If intCont > 1 Then
                    'Nos quedamos con la parte correcta
                    If EsCadenaSoloLetrasConsonantes(strcad.Substring(0, intCont)) Then
                        strSalida = strcad.Substring(intCont + 1, strcad.Length - intCont - 1)
                    ElseIf Not EsCadenaSoloLetrasNombresValidos(strcad.Substring(0, intCont)) Then
                        strSalida = strcad.Substring(intCont + 1, strcad.Length - intCont - 1)
                    Else
                        strSalida = strcad
                    End If
                ElseIf intCont = 1 Then
                    ' A one-letter first token is joined to what follows, so "A NTONIO GIL" gives
                    ' "ANTONIO GIL".
                    strSalida = strcad.Substring(0, 1) & strcad.Substring(2, strcad.Length - 2)
                Else
                    strSalida = strcad
                End If
            Else

                ' For a line that is not letters only, when the first space lies within the first
                ' six characters, the text after it is taken. If that still holds non-letters, the
                ' line is rebuilt from its words. With two words, the second is taken when it has
                ' two or more letters, otherwise the first. With more words, the trailing run of
                ' such words is taken, so "X1 LUIS 7 ANA GIL" gives "ANA GIL".
                intCont = strcad.IndexOf(" ", 0)
                If intCont >= 0 And intCont <= 5 Then
                    strSalida = Trim(strcad.Substring(intCont, strcad.Length - intCont))
                    If Not EsCadenaSoloLetras(strSalida) Then
                        strSalida = ""
                        arrWords = strcad.Split(" ")

                        'limpiamos casos en los que haya aceptado como nombre, basura (CARLA AL, CARLA E, etc)
                        If arrWords.Length = 2 Then
                            If arrWords(1).Length >= 2 AndAlso EsCadenaSoloLetras(arrWords(1)) Then
                                strSalida = arrWords(1)
                            Else
                                strSalida = arrWords(0)
                            End If
                        Else

                            For i As Integer = arrWords.GetUpperBound(0) To 0 Step -1
                                If arrWords(i).Length >= 2 AndAlso EsCadenaSoloLetras(arrWords(i)) Then
                                    strSalida = (arrWords(i) & " " & strSalida).Trim
                                Else
                                    Exit For
                                End If
                            Next
                        End If

                    End If
                ElseIf EsCadenaCorrectaSoloLetras(strBackup.Replace("/I", "")) Then
                    DevolverCadenaEntrada = True
                ElseIf EsCadenaCorrectaSoloLetras(strBackup.Replace("/1", "")) Then
                    DevolverCadenaEntrada = True
                End If
            End If
        Catch ex As Exception
            strSalida = ""
        End Try

        If DevolverCadenaEntrada AndAlso strSalida = "" Then
            Return strBackup
        End If


        Return strSalida
    End Function

    ''' <summary>
    ''' Inserts slashes into a digit string, choosing the layout by length. Eight characters give
    ''' dd/mm/yyyy and seven give d/mm/yyyy, without validation: "12345678" gives "12/34/5678". With
    ''' AlternarAñoFechaInglesa, six characters are read as yymmdd ("123456" gives "56/34/12");
    ''' without it they keep their order. Longer or shorter inputs come back unchanged.
    ''' </summary>
    Public Function DarFormatoFeccha(ByVal sFecha As String, Optional ByVal AlternarAñoFechaInglesa As Boolean = True) As String
        Dim lngcad As Integer

        lngcad = sFecha.Length

        If lngcad > 8 Then
            Return sFecha
        ElseIf lngcad = 8 Then
            sFecha = sFecha.Substring(0, 2) & "/" & sFecha.Substring(2, 2) & "/" & sFecha.Substring(4, 4)
            Return sFecha
        Else
            If lngcad = 7 Then
                sFecha = sFecha.Substring(0, 1) & "/" & sFecha.Substring(1, 2) & "/" & sFecha.Substring(3, 4)
            Else
                If lngcad = 6 Then
                    If AlternarAñoFechaInglesa Then
                        sFecha = sFecha.Substring(4, 2) & "/" & sFecha.Substring(2, 2) & "/" & sFecha.Substring(0, 2)
                    Else
                        sFecha = sFecha.Substring(0, 2) & "/" & sFecha.Substring(2, 2) & "/" & sFecha.Substring(4, 2)
                    End If

                    Dim fecha As DateTime
                    ' Only the six-character case is parsed, using the current culture, and a
                    ' failure returns the slashed text as built. On success the date is written in
                    ' es-ES short form, parsed back with the current culture and cut to its first
                    ' ten characters. The final layout and the expansion of the two-digit year
                    ' therefore depend on the culture the process runs under.
                    If Not Date.TryParse(sFecha, fecha) Then
                        GoTo FechaErronea
                    End If

                    fecha = CDate(fecha.ToString("d", System.Globalization.CultureInfo.CreateSpecificCulture("es-ES")))

                    Return fecha.ToString.Substring(0, 10)
                Else

                    Return sFecha
                End If
            End If
' The seven-character case also reaches this label and returns its slashed text.
FechaErronea:
            Return sFecha
        End If

    End Function

    ''' <summary>
    ''' Only uppercase Ò, Ó, Ú and Í are folded to plain vowels; Á, É and lowercase accented letters
    ''' are kept.
    ''' </summary>
    Public Function QuitarAcentosLeidosOCR(ByVal scad As String) As String
        Return scad.Replace("Ò", "O").Replace("Ó", "O").Replace("Ú", "U").Replace("Í", "I")
    End Function

    ''' <summary>
    ''' Copies scad, inserting a space wherever scadDos has one that scad lacks. cont counts the
    ''' inserted spaces and shifts the read position in scad, so "ANALUIS" against "ANA LUIS" gives
    ''' "ANA LUIS" with the length of scadDos. scad must hold all the other characters. When scad is
    ''' the longer string, the loop emits scad's own characters, so scad comes back unchanged.
    ''' </summary>
    Public Function IgualarEspacios(ByVal scad As String, ByVal scadDos As String) As String

        Dim sresultado As String = ""
        Dim i As Integer = 0
        Dim strMasCorta As String = ""
        Dim strMasLarga As String = ""
        Dim cont As Integer = 0

        strMasCorta = scad
        strMasLarga = scadDos


        If scad.Length > scadDos.Length Then
            While i < strMasCorta.Length
                If strMasCorta(i) = Chr(32) AndAlso strMasLarga(i - cont) <> Chr(32) Then
                    cont += 1
                    sresultado &= Chr(32)
                Else
                    sresultado &= strMasCorta(i)
                End If
                i += 1
            End While
        Else
            While i < strMasLarga.Length
                If strMasLarga(i) = Chr(32) AndAlso strMasCorta(i - cont) <> Chr(32) Then
                    cont += 1
                    sresultado &= Chr(32)
                Else
                    sresultado &= strMasCorta(i - cont)
                End If
                i += 1
            End While
        End If

        Return sresultado
    End Function

    ''' <summary>
    ''' Strips leading noise from an address line and returns "" if anything raises. When the first
    ''' space comes before the middle of the text, a first token of "C" or "O" keeps the line
    ''' exactly as given. A letters-only first token that has a vowel and is not junk is kept, apart
    ''' from the cases below. Any other first token is removed, so "12 0/ ABC" gives "0/ ABC" before
    ''' the fixes further down.
    ''' </summary>
    Public Function LimpiarSuciedadAlInicioDomicilioPermisoRes(ByVal strcad As String) As String
        Dim strcad1 As String = ""
        Dim i As Integer = 0

        Try
            Dim PrimerEsp As Integer = strcad.IndexOf(Chr(32))

            If PrimerEsp >= 0 AndAlso PrimerEsp < strcad.Length - PrimerEsp Then
                strcad1 = strcad.Substring(0, PrimerEsp)
                If strcad1 = "C" OrElse strcad1 = "O" Then
                    Return strcad
                ElseIf EsCadenaSoloLetras(strcad1) And Not EsCadenaSoloLetrasConsonantes(strcad1) And Not EsCadenaBasuraConocida(strcad1) Then
                    'Puede ser una cadena del estilo C D AVDA DE MADRID
                    strcad1 = strcad
                    Dim SegundoEspacio As Integer = strcad.IndexOf(Chr(32), PrimerEsp + 1)
                    ' When the second token is a single character, the first token is dropped.
                    ' When a double space follows the first token, it is dropped too, unless the
                    ' line holds a triple space and the second space lies past index 4; then the
                    ' line is returned untouched.
                    If SegundoEspacio > 0 AndAlso PrimerEsp = SegundoEspacio - 2 Then
                        strcad1 = Trim(strcad.Substring(PrimerEsp, strcad.Length - PrimerEsp))
                    ElseIf SegundoEspacio > 0 AndAlso PrimerEsp = SegundoEspacio - 1 Then
                        'Cogemos el segundo espacio y vemos si lo que hay entre medias tiene espacios o no
                        If strcad.Contains("   ") AndAlso SegundoEspacio > 4 Then
                            Return strcad
                        End If
                        strcad1 = Trim(strcad.Substring(PrimerEsp, strcad.Length - PrimerEsp))

                    End If

                Else
                    strcad1 = Trim(strcad.Substring(PrimerEsp, strcad.Length - PrimerEsp))
                End If
            Else

                ' Counts leading digits. They are removed when they are no longer than the rest,
                ' so "12ABCDE" gives "ABCDE" while "12345AB" is kept. If every character is a
                ' digit, the index runs past the end and the Catch returns an empty string.
                For i = 0 To strcad.Length
                    If Not IsNumeric(strcad(i)) Then Exit For
                Next

                If i = 0 Or i <= strcad.Length - i Then
                    strcad1 = strcad.Substring(i, strcad.Length - i).Trim
                Else
                    strcad1 = strcad.Trim
                End If
            End If

            ' A leading 0 or O becomes C, so "0/ ABC" gives "C/ ABC", and a trailing " 1/" is
            ' removed. An empty result makes strcad1(0) raise, which also ends in the empty-string
            ' Catch.
            If strcad1(0) = "0" Or strcad1(0) = "O" Then
                strcad1 = "C" & strcad1.Substring(1, strcad1.Length - 1)
            End If

            If strcad1.EndsWith(" 1/") Then
                strcad1 = strcad1.Substring(0, strcad1.Length - 3).Trim
            End If

        Catch ex As Exception
            strcad1 = ""
        End Try

        Return strcad1
    End Function

    ''' <summary>
    ''' Inserts " / " between two names read without a separator, treating an "I" as the misread
    ''' slash and dropping it. With two usable I's, the text before the first I (if two or more
    ''' characters long) or before the second is used when Diccionarios.NombresPropios knows it.
    ''' Otherwise the split falls at a third I, or else at the second. Exceptions leave the input
    ''' unchanged.
    ''' </summary>
    Public Function SepararNombresPadres(ByVal sCad As String) As String
        Dim scaddos As String = sCad
        Dim lngprimera As Integer = 0
        Dim lngsegunda As Integer = 0
        Dim lngtercera As Integer = 0
        Dim strpadre As String = ""
        Try
            lngprimera = sCad.IndexOf("I")
            If lngprimera > 0 And lngprimera < sCad.Length Then

                lngsegunda = sCad.IndexOf("I", lngprimera + 1)
                If lngsegunda > 0 AndAlso lngsegunda < sCad.Length - 2 Then

                    'Esto es para los padres de cara B de e-dni30

                    'debemos mirar si está el padre monoletra o no
                    '1- el de delante
                    If lngprimera >= 2 Then
                        strpadre = sCad.Substring(0, lngprimera)
                        If Diccionarios.NombresPropios.ExisteClave(strpadre) Then
                            scaddos = strpadre & " / " & sCad.Substring(lngprimera + 1, sCad.Length - lngprimera - 1).ToString
                            Return scaddos
                        Else
                            '2- el de detras del padre
                            strpadre = sCad.Substring(0, lngsegunda)
                        End If
                    Else
                        strpadre = sCad.Substring(0, lngsegunda)
                    End If

                    If Diccionarios.NombresPropios.ExisteClave(strpadre) Then
                        scaddos = strpadre & " / " & sCad.Substring(lngsegunda + 1, sCad.Length - lngsegunda - 1).ToString
                        Return scaddos
                    Else
                        'Miramos la tercera partimos SEGUNDO ESPACIO + 1 y acortamos mas
                        lngtercera = sCad.IndexOf("I", lngsegunda + 1)
                        If lngtercera > 0 AndAlso lngtercera < sCad.Length - 2 Then
                            strpadre = sCad.Substring(0, lngtercera)
                            scaddos = strpadre & " / " & sCad.Substring(lngtercera + 1, sCad.Length - lngtercera - 1).ToString
                            Return scaddos
                        Else
                            scaddos = strpadre & " / " & sCad.Substring(lngsegunda + 1, sCad.Length - lngsegunda - 1).ToString
                            Return scaddos
                        End If
                    End If

                ElseIf lngprimera > 2 And lngprimera < sCad.Length - 3 Then
                    scaddos = scaddos.Replace("I", " / ")
                End If
            End If
        Catch ex As Exception

        End Try

        Return scaddos

    End Function

    ''' <summary>
    ''' Every Q becomes O unless the text contains "QU" or "IZQ" anywhere; in that case no Q is
    ''' touched. "QRTIZ" gives "ORTIZ", while "QUESADA" is kept. Text shorter than two characters,
    ''' or with no Q, is returned as is.
    ''' </summary>
    Public Function ArreglarQporO(ByVal scad As String) As String
        Dim sPaciente As String = ""
        Try
            If scad.IndexOf("Q") < 0 OrElse scad.Length < 2 Then Return scad

            sPaciente = scad
            If scad.IndexOf("QU") < 0 AndAlso scad.IndexOf("IZQ") < 0 Then
                sPaciente = scad.Replace("Q", "O")
            End If
        Catch ex As Exception

        End Try

        Return sPaciente
    End Function
    ''' <summary>
    ''' Builds a copy of cNombre that is usable as a file name. Spaces, hyphens, underscores,
    ''' parentheses, Ñ and accented Spanish vowels are kept, and the listed punctuation is dropped.
    ''' Other characters survive only as digits or unaccented letters. The result is cut to 100
    ''' characters. On an error a message box is shown and the text built so far is returned.
    ''' </summary>
    Public Function QUITARCARACTERESNOVALIDOSNOMBREFILES(ByVal cNombre As String) As String
        '*** Eliminamos los carácteres no válidos para el nombre de archivo
        Dim s1 As String
        Dim i As Integer
        Dim sCadena As String
        Dim lCar As Integer
        On Error GoTo ControlError
        sCadena = ""
        QUITARCARACTERESNOVALIDOSNOMBREFILES = ""
        s1 = cNombre
        For i = 1 To Len(s1)
            sCadena = Mid(s1, i, 1)
            If sCadena = " " Or sCadena = "-" Or sCadena = "_" Or sCadena = ")" Or sCadena = "(" Or sCadena = "Ñ" Or sCadena = "ñ" _
                Or sCadena = "Á" Or sCadena = "É" Or sCadena = "Í" Or sCadena = "Ó" Or sCadena = "-" Or sCadena = "Ú" Or sCadena = "á" Or sCadena = "é" Or sCadena = "í" Or sCadena = "ó" Or sCadena = "ú" Then
                QUITARCARACTERESNOVALIDOSNOMBREFILES = QUITARCARACTERESNOVALIDOSNOMBREFILES & sCadena
            Else
                If sCadena = ":" Or sCadena = "," Or sCadena = ";" Or sCadena = "?" Or sCadena = "¿" Or sCadena = "!" Then
                    GoTo Siguiente
                End If
                ' Asc gives the code in the system ANSI code page; only codes 48-57, 65-90 and
                ' 97-122 pass this test, so every other character not listed above is dropped.
                lCar = Asc(sCadena)
                If Not (lCar < 48 Or (lCar >= 58 And lCar <= 64) Or (lCar >= 91 And lCar <= 96) Or lCar >= 123) Then  'Carácteres no válidos
                    QUITARCARACTERESNOVALIDOSNOMBREFILES = QUITARCARACTERESNOVALIDOSNOMBREFILES & sCadena
                End If
            End If
Siguiente:
        Next i

        If Len(QUITARCARACTERESNOVALIDOSNOMBREFILES) > 100 Then
            QUITARCARACTERESNOVALIDOSNOMBREFILES = Left(QUITARCARACTERESNOVALIDOSNOMBREFILES, 100)
        End If
L0:
        On Error Resume Next
        Exit Function
ControlError:
        MsgBox("Error " & Err.Number & ": " & Err.Description, MsgBoxStyle.Critical, "FuncionesCadenas.QUITARCARACTERESNOIMPRIMIBLES")
        Resume L0
        Resume
    End Function


    ''' <summary>
    ''' Corrects each name against Diccionarios.NombresPropios and reports in intConfianza how many
    ''' words were recognised. Letter-spaced lines are rebuilt into words first. Words of three or
    ''' more characters that are not articles are looked up as read, then with H changed to M, then
    ''' through ObtenerCorreccion, and finally merged with a short following token. Shorter words,
    ''' articles and slashes are copied as they are.
    ''' </summary>
    Public Function CorregirNombresPadres(ByVal sPadres As String, ByRef intConfianza As Integer) As String

        Dim scad As String = ""
        Dim arrPadresSplit() As String
        Dim sPalabra As String = ""
        Dim intalmente As Integer = 0
        Dim intPalabras As Integer = 0
        Dim sCorreccionPadre As String = ""

        If EsDomiclioPadresLeidoConEspacios(sPadres) Then
            arrPadresSplit = DividirDomicilioPadresConEspaciosMal(sPadres)
        Else
            arrPadresSplit = sPadres.Split(" ")
        End If

        ' A single token such as "LUIS/ANA" is split into "LUIS", "/" and "ANA"; a slash at index
        ' 0 does not trigger this.
        If arrPadresSplit.Length = 1 Then
            If sPadres.IndexOf("/") > 0 Then
                sPadres = sPadres.Replace("/", " / ")
                sPadres = sPadres.Replace("  ", " ")
                arrPadresSplit = sPadres.Split(" ")
            End If
        End If
        For i As Integer = 0 To arrPadresSplit.GetUpperBound(0)
            If arrPadresSplit(i) IsNot Nothing Then
                sPalabra = arrPadresSplit(i).Trim
                If sPalabra <> "" Then
                    If sPalabra.Length >= 3 AndAlso Not ModExpresionesRegulares.EsArticulo(sPalabra) Then

                        'Si esta dentro de nuestro diccionario de padres lo metemos sin analizarlo
                        If Diccionarios.NombresPropios.ExisteClave(sPalabra) Then
                            scad &= " " & sPalabra
                            intalmente += 1
                        ElseIf sPalabra.IndexOf("H") >= 0 Then
                            'Si no esta dentro del diccionario de padres lo tratamos
                            '1-Cambiamos las H por M
                            sPalabra = Cambiar_H_por_M(sPalabra)

                            If Diccionarios.NombresPropios.ExisteClave(sPalabra) Then
                                scad &= " " & sPalabra
                                intalmente += 1
                            Else
                                'No ha estado en el diccionario, intentamos encontrarla por sugerencias
                                sCorreccionPadre = Diccionarios.NombresPropios.ObtenerCorreccion(arrPadresSplit(i))
                                If sCorreccionPadre <> "" Then
                                    scad &= " " & sCorreccionPadre
                                    intalmente += 1
                                Else
                                    scad &= " " & arrPadresSplit(i).Trim
                                End If
                            End If
                        Else
                            '2-Miramos las sugerencias de nuestro diccionario de padres
                            sCorreccionPadre = Diccionarios.NombresPropios.ObtenerCorreccion(sPalabra)
                            If sCorreccionPadre <> "" Then
                                scad &= " " & sCorreccionPadre
                                intalmente += 1
                            Else
                                '3-Intentamos unirla con la siguiente palabra si esta es corta
                                sPalabra = arrPadresSplit(i).Trim
                                ' Merging is tried only when at least two more tokens follow and
                                ' the next one is shorter than three characters with no slash, so
                                ' "MARI" followed by "A" is looked up as "MARIA". A failed merge
                                ' with no suggestion copies the word and subtracts two from the
                                ' score, pushing confidence towards zero.
                                If i < (arrPadresSplit.GetUpperBound(0) - 1) AndAlso _
                                sPalabra.Length >= 3 AndAlso Not ModExpresionesRegulares.EsArticulo(sPalabra) AndAlso _
                                Not arrPadresSplit(i + 1) Is Nothing AndAlso arrPadresSplit(i + 1).Length < 3 AndAlso Not arrPadresSplit(i + 1).Contains("/") Then
                                    sPalabra = sPalabra.Trim() & arrPadresSplit(i + 1).Trim()
                                    If Not Diccionarios.NombresPropios.ExisteClave(sPalabra) Then
                                        'No ha estado en el diccionario, intentamos encontrarla por sugerencias
                                        sCorreccionPadre = Diccionarios.NombresPropios.ObtenerCorreccion(sPalabra)
                                        If sCorreccionPadre <> "" Then
                                            scad &= " " & sCorreccionPadre
                                            intalmente += 1
                                        Else
                                            scad &= " " & arrPadresSplit(i).Trim()
                                            intalmente -= 2
                                        End If
                                    Else
                                        scad &= " " & sPalabra
                                        intalmente += 1
                                    End If

                                Else
                                    scad &= " " & arrPadresSplit(i).Trim
                                End If
                            End If
                        End If
                        ' intPalabras counts every non-empty token except "/", short words and
                        ' articles included, and is the denominator of the confidence.
                        intPalabras += 1
                    Else
                        scad &= " " & sPalabra
                        If sPalabra <> "/" Then
                            intPalabras += 1
                        End If
                    End If
                End If
            End If
        Next


        Dim sPorcentaje As Single = 0

        ' A negative score gives 0. With more than one counted word and exactly one unrecognised,
        ' the result is 90: "LUIS Y ANA" with both names known has 3 words and a score of 2.
        ' Otherwise the truncated percentage is used, so one hit in three words gives 33 and two
        ' known names around a slash give 100. With no counted words, 0 / 0 is NaN, no Case
        ' matches, and intConfianza keeps its incoming value.
        If intalmente < 0 Then
            intConfianza = 0
            Return scad.Trim
        ElseIf intPalabras > 1 AndAlso intPalabras - 1 = intalmente Then
            'En caso de que tengamos 2 padres y nos de la confianza maxima
            intConfianza = 90
            Return scad.Trim
        Else
            sPorcentaje = (intalmente * 100) / intPalabras

            Select Case sPorcentaje
                Case Is < 0
                    intConfianza = 0
                Case 0
                    intConfianza = 0
                Case Is > 0
                    intConfianza = Int(sPorcentaje)
            End Select
            Return scad.Trim
        End If

    End Function

    ''' <summary>
    ''' Appends to arrImcompleto up to three lines containing "&lt;" taken from arrOrig, in their
    ''' original order. Three slots are reserved after the existing lines and filled backwards while
    ''' arrOrig is scanned from its end, stopping after three. ReDim Preserve builds a new array, so
    ''' arrImcompleto is not resized. With none found, arrImcompleto itself is returned.
    ''' </summary>
    Public Function AnnadirArrayOCRLineasICAO_DniB(ByVal arrOrig() As String, ByVal arrImcompleto() As String) As String()
        Dim arrFinal() As String = Nothing
        Dim ContOrgLineas As Integer
        Dim ContLineasAnnadivas As Integer = 0

        arrFinal = arrImcompleto

        'Vamos a coger desde atras sólo las lineas completas hasta que lleguemos a 3
        ContOrgLineas = arrImcompleto.GetUpperBound(0) + 3
        ReDim Preserve arrFinal(ContOrgLineas)

        For i As Integer = arrOrig.GetUpperBound(0) To 0 Step -1
            If arrOrig(i).IndexOf("<") >= 0 Then
                arrFinal(ContOrgLineas) = arrOrig(i)
                ContOrgLineas -= 1
                ContLineasAnnadivas += 1

                'Annadimos a partir de arrOrig(1) hasta arrOrig(3)
                If ContLineasAnnadivas >= 3 Then
                    Exit For
                End If

            Else
                If ContLineasAnnadivas >= 3 Then
                    Exit For
                End If
            End If
        Next
        'Si hemos llegado hasta aqui no hay ninguna linea antes de arrOrig(0).

        If ContLineasAnnadivas = 0 Then
            arrFinal = arrImcompleto
        ElseIf ContLineasAnnadivas = 1 Then
            ContOrgLineas = arrImcompleto.GetUpperBound(0) + 1
            arrFinal(ContOrgLineas) = arrFinal(arrFinal.GetUpperBound(0))
            ReDim Preserve arrFinal(ContOrgLineas)
        ElseIf ContLineasAnnadivas = 2 Then
            ContOrgLineas = arrImcompleto.GetUpperBound(0) + 1
            arrFinal(ContOrgLineas) = arrFinal(arrFinal.GetUpperBound(0) - 1)
            arrFinal(ContOrgLineas + 1) = arrFinal(arrFinal.GetUpperBound(0))
            ReDim Preserve arrFinal(ContOrgLineas + 1)

        End If


        Return arrFinal
    End Function

    ''' <summary>
    ''' Recognises lines that are known noise rather than data. The first tests use the line as
    ''' given: endings ESP or ESF, a QQ...Q shape, fixed strings, consonant-only lines of up to
    ''' three characters, and lines whose noise-stripped form is "EXP". The later tests remove
    ''' spaces first and look for label words, runs of I, O or E, and a long list of fixed
    ''' fragments.
    ''' </summary>
    Public Function EsCadenaBasuraConocida(ByVal strLinea As String) As Boolean
        If strLinea.EndsWith("ESP") OrElse strLinea.EndsWith("ESF") Then
            Return True
        ElseIf strLinea.StartsWith("QQ") AndAlso strLinea.EndsWith("Q") Then
            Return True
        ElseIf strLinea = "AE" OrElse strLinea = "UQAI" OrElse strLinea = "HU0" OrElse strLinea = "UOAI" OrElse strLinea = "LUGA" OrElse strLinea = "1LUGAA" OrElse strLinea = "U1AR" OrElse strLinea = "LIIOAH" OrElse strLinea = "LIIQAH" OrElse strLinea = "WMHNW" OrElse strLinea = "NADL" OrElse strLinea = "INADL" OrElse strLinea = "INM" OrElse strLinea = "1WGAR" OrElse strLinea = "UÍIMMH" OrElse strLinea = "UMMW" OrElse strLinea = "HQMW" Then
            Return True
        ElseIf strLinea = "DDID" OrElse strLinea = "1I" OrElse strLinea = "WN" Then
            Return True
        ElseIf (strLinea.Length <= 3 AndAlso EsCadenaSoloLetrasConsonantes(strLinea)) OrElse strLinea = "IDESP" Or strLinea = "IDESF" OrElse strLinea = "ESP" OrElse strLinea = "ENT" Or
            EsCadenaSoloLetrasconSuciedadAlInicio(strLinea) = "EXP" Then
            Return True
        Else
            ' From here on spaces are ignored, so "N A C I O N A L" matches "NACIONA" just as
            ' "NACIONAL" does.
            strLinea = strLinea.Replace(Chr(32), "").Trim
            If strLinea.Contains("NACIONA") Or strLinea.Contains("DOCUMENT") Or strLinea.Contains("IDENTI") Or strLinea.Contains("TRABAJO") Or strLinea.Contains("IÍWO") Then
                Return True
            ElseIf strLinea = "ISQ" OrElse strLinea = "ISQ" OrElse strLinea = "ZENN" OrElse strLinea = "NTIE" OrElse strLinea = "QLEES" OrElse strLinea = "STE" OrElse strLinea = "ENT" OrElse strLinea = "LENT" OrElse strLinea = "ESP" OrElse strLinea = "RCI" OrElse
                    strLinea = "IDD" OrElse strLinea = "FWMA" OrElse strLinea = "GAR" Then
                Return True
            ElseIf strLinea.IndexOf("III") >= 0 AndAlso strLinea.Length < 6 OrElse strLinea.IndexOf("OOO") >= 0 OrElse strLinea.IndexOf("EEE") >= 0 Then
                Return True
            ElseIf strLinea.Contains("SSIILGD") OrElse strLinea.Contains("IJOIJ") OrElse strLinea.Contains("21ÁS1") OrElse strLinea.Contains("NMXEM") Then
                Return True
            ElseIf strLinea.StartsWith("IIIII") OrElse strLinea.Contains("IIII") OrElse strLinea.Contains("ÍII") OrElse strLinea.StartsWith("ÍÍ") OrElse strLinea = "H/A" OrElse strLinea.Contains("HIJOIADE") OrElse strLinea.Contains("HIJDA") OrElse strLinea.Contains("HIJOAD") OrElse strLinea.Contains("HIJOADE") OrElse strLinea.Contains("HJODE") OrElse strLinea.Contains("HJO/DE") OrElse strLinea.Contains("HIJD") OrElse strLinea.Contains("HIJO/DE") OrElse strLinea.Contains("H0/A") OrElse strLinea = "HIA" Then
                Return True
            ElseIf strLinea.StartsWith("HIJO") OrElse strLinea = "HJOIA" OrElse strLinea.Contains("HIJUIADE") Then
                Return True
            ElseIf strLinea = "LÉÉA" OrElse strLinea = "UL15" OrElse strLinea = "ÉÚ6Á" OrElse strLinea = "AHPN" OrElse strLinea = "UAQ" OrElse strLinea = "KUQ" OrElse strLinea = "/UQ" _
                    OrElse strLinea = "ÚEA" OrElse strLinea = "ARD" Then
                Return True
            ElseIf strLinea = "1/Q" OrElse strLinea = "GAR" OrElse strLinea = "GAH" OrElse strLinea = "ÓÚSM" OrElse strLinea = "UG5" OrElse strLinea = "11//" OrElse strLinea = "1//" OrElse strLinea = "IMAI" _
                    OrElse strLinea = "A119" Then
                Return True
            ElseIf strLinea = "LUQ" OrElse strLinea = "LUG" OrElse strLinea = "UUFJÚL" OrElse strLinea = "//M" OrElse strLinea = "W59" OrElse strLinea = "UMDE" OrElse strLinea = "1101" OrElse strLinea.Contains("///") Then
                Return True
            ElseIf strLinea = "G15" OrElse strLinea = "IIQ" OrElse strLinea = "LUGX" OrElse strLinea = "LÚ6A" OrElse strLinea = "GBII" OrElse strLinea = "0Ó5" Then
                Return True
            ElseIf strLinea = "UJGAR" OrElse strLinea = "MIENW" OrElse strLinea = "LZLIL" OrElse strLinea = "AAVAÑ" OrElse strLinea = "AAEAAÑ" Then
                Return True
            ElseIf strLinea = "OIA" OrElse strLinea = "HUWDE" OrElse strLinea = "IITQ" OrElse strLinea = "WILU" OrElse strLinea = "WO/A" OrElse strLinea = "GAA" OrElse strLinea = "MÚ3" OrElse _
                    strLinea = "GO" OrElse strLinea = "AEATO" Then
                Return True
            ElseIf strLinea.Contains("0/AOE") OrElse strLinea.StartsWith("//") OrElse strLinea = "IWH" OrElse strLinea = "PÚ2C" OrElse strLinea = "DOMICILIO" _
                    OrElse strLinea = "LÓG9" OrElse strLinea = "ÚG9" Then
                Return True
            ElseIf strLinea = "GAW" OrElse strLinea = "ADD" OrElse strLinea = "UHN" OrElse strLinea = "L5A1" Then
                Return True
            ElseIf strLinea = "UJGAR" Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns a copy of arrOrig extended by as many slots as arrImcompleto has, with each
    ''' arrImcompleto line containing "&lt;" appended in order. Slots left over when some lines lack
    ''' "&lt;" stay Nothing: four lines plus five candidates, three of which qualify, give nine
    ''' slots with the last two Nothing.
    ''' </summary>
    Public Function AnnadirArrayOCRLineasICAO_eDniB(ByVal arrOrig() As String, ByVal arrImcompleto() As String) As String()
        Dim arrFinal() As String = Nothing
        Dim ContOrgLineas As Integer

        arrFinal = arrOrig
        ContOrgLineas = arrOrig.GetUpperBound(0)
        ReDim Preserve arrFinal(ContOrgLineas + arrImcompleto.GetUpperBound(0) + 1)
        ContOrgLineas += 1
        For i As Integer = 0 To arrImcompleto.GetUpperBound(0)
            If arrImcompleto(i).IndexOf("<") >= 0 Then
                arrFinal(ContOrgLineas) = arrImcompleto(i)
                ContOrgLineas += 1
            End If
        Next

        Return arrFinal
    End Function

    ''' <summary>
    ''' Removes spaces around hyphens: "ABC - DEF" and "ABC- DEF" both give "ABC-DEF".
    ''' </summary>
    Public Function FormatearGuion(ByVal strcad As String) As String
        Return strcad.Replace(" - ", "-").Replace("- ", "-").Replace(" -", "-")
    End Function


    ''' <summary>
    ''' Decides whether text was read one character at a time with spaces between. After splitting
    ''' on single spaces, exactly two tokens give False. A second token of three or more characters
    ''' gives False at once, and four empty tokens give True at once, whichever comes first.
    ''' Otherwise True needs no long token, or else no empty tokens, more than five tokens, at least
    ''' one single character and at most two tokens that are not single characters.
    ''' </summary>
    Public Function EsDomiclioPadresLeidoConEspacios(ByVal scad As String) As Boolean
        Dim contador As Integer = 0
        Dim contadorCadena As Integer = 0
        Dim bResultado As Boolean = True
        Dim arrCad() As String = scad.Split(Chr(32))

        If arrCad.Length = 2 Then Return False

        ' Examples: "J U A N  L U I S" has no long token and gives True, "ANA LUIS GIL" gives
        ' False at "LUIS", and an empty string yields one empty token and also gives True.
        For i As Integer = 0 To arrCad.GetUpperBound(0)
            If arrCad(i).Length >= 3 Then
                If bResultado = False Then
                    Return False
                End If
                bResultado = False
            Else
                'Nos aseguramos de que no sean más de 3 espacios intercalados en un domicilio.
                If String.IsNullOrEmpty(arrCad(i).Replace(Chr(32), "")) Then
                    contador += 1
                    If contador >= 4 Then
                        Return True
                    End If
                ElseIf arrCad(i).Length = 1 Then
                    contadorCadena += 1
                End If

            End If
        Next

        'Evitamos casos en los que sólo hay dos palabras grandes y las demás son intercaladas
        If contador = 0 AndAlso arrCad.Length > 5 AndAlso (arrCad.Length - contadorCadena) <= 2 AndAlso contadorCadena > 0 Then Return True

        Return bResultado
    End Function

    ''' <summary>
    ''' Rebuilds words from a letter-spaced line. Tokens between single spaces are concatenated.
    ''' Every second empty token since the last break, that is a run of three spaces, starts a new
    ''' word. A new word also starts when digits follow a letters-only word. "J U A N   1 2" gives
    ''' "JUAN" and "12". If no break ever happened, the plain split is returned.
    ''' </summary>
    Public Function DividirDomicilioPadresConEspaciosMal(ByVal scad As String) As String()
        Dim arrInicial() As String = scad.Split(Chr(32))
        Dim arrNuevo(0) As String
        Dim intPos As Integer = 0
        Dim bEspacio As Boolean = False


        For i As Integer = 0 To arrInicial.GetUpperBound(0)
            If arrInicial(i) = String.Empty Then
                If bEspacio Then
                    intPos += 1
                    bEspacio = False
                Else
                    bEspacio = True

                End If
            Else
                ' The bounds check is needed because intPos can be one past the array after a
                ' space break until the next token extends it; Nothing & text gives the text, so
                ' the new slot needs no initial value.
                If intPos <= arrNuevo.GetUpperBound(0) AndAlso EsCadenaSoloLetras(arrNuevo(intPos)) AndAlso EsCadenaSoloNumeros(arrInicial(i)) Then
                    intPos += 1
                    bEspacio = False
                End If

                ReDim Preserve arrNuevo(intPos)
                arrNuevo(intPos) &= arrInicial(i)

            End If
        Next

        'Si no se ha creado ningun nuevo covertimos los nuevos en el original
        If intPos = 0 Then
            arrNuevo = arrInicial
        End If
        Return arrNuevo
    End Function

    ''' <summary>
    ''' Treats double spaces as word breaks and drops single spaces, so "J U A N  L U I S" gives
    ''' "JUAN LUIS". The double-space test runs on the untrimmed input and counts only from index 1,
    ''' so text whose only double space is leading comes back just trimmed. An asterisk in the input
    ''' also ends up as a space.
    ''' </summary>
    Public Function ArreglarDoblesEspacios(ByVal scad As String) As String
        Dim strcad As String = scad.Trim
        If scad.IndexOf("  ") <= 0 Then
            Return strcad
        End If

        strcad = strcad.Replace("  ", "*")
        strcad = strcad.Replace(Chr(32), "")
        strcad = strcad.Replace("*", Chr(32))
        Return strcad
    End Function

    ''' <summary>
    ''' Rejoins letters that OCR separated with single spaces while keeping real word gaps. Double
    ''' spaces become "*" markers, and a pair of markers collapses into one. A single space is kept
    ''' only after a run of three or more characters: "J U A N  LUIS GIL" gives "JUAN LUIS GIL". If
    ''' any space was kept, the result goes through RevisarEspaciosSinLimpiar. Without a double
    ''' space after index 0, the text comes back unchanged.
    ''' </summary>
    Public Function ArreglarEspaciosIntercalados(ByVal scad As String) As String
        Dim strcad As String = ""
        Dim stract As String = ""
        Dim ContLetrasSoloIntercaladas As Integer = 0
        Dim OEncontradoLetrasSeguidasAlFinal As Boolean = False

        If scad.IndexOf("  ") <= 0 Then
            Return scad
        End If

        scad = scad.Replace("  ", "*")
        scad = scad.Replace("**", "*")

        'En su condición, * significa un espacio
        For i As Integer = 0 To scad.Length - 1
            stract = scad.Substring(i, 1)
            If stract <> Chr(32) Then
                strcad &= stract
                ContLetrasSoloIntercaladas += 1
                If stract = "*" Then
                    ContLetrasSoloIntercaladas = 0
                End If
            Else
                If ContLetrasSoloIntercaladas >= 3 Then
                    strcad &= stract
                    OEncontradoLetrasSeguidasAlFinal = True
                End If
                ContLetrasSoloIntercaladas = 0
            End If
        Next

        strcad = strcad.Replace("*", Chr(32))

        'Una vez reconstruida le volvemos a limpiar como antes para ver si hay alguna más. Es el caso de F R G G A R  R X R
        If OEncontradoLetrasSeguidasAlFinal Then
            Return RevisarEspaciosSinLimpiar(strcad)
        End If

        Return strcad
    End Function

    'Funcion que revisa los espacios como ArreglarDoblesEspacios pero sin limpiar, y no lo limpia para poder incluir letras sueltas si es conveniente
    Public Function RevisarEspaciosSinLimpiar(ByVal scad As String) As String
        Dim scadMal() As String = Split(scad, Chr(32))
        Dim scadBien As String
        Dim i As Integer = 0

        If scadMal.Length <= 1 Then Return scad

        scadBien = ""

        While i <= scadMal.GetUpperBound(0)
            If String.IsNullOrEmpty(scadMal(i)) Then
                GoTo Siguiente
            End If
            'Solo metemos espacios en la cadena bien hecha si ambas silabas del espacio son distintas de nulls.Y mas de 2 caracteres
            If i < scadMal.GetUpperBound(0) AndAlso Not String.IsNullOrEmpty(scadMal(i + 1)) AndAlso scadMal(i + 1).Length < 3 Then
                'Caso de los padres guion guion
                scadBien &= Chr(32) & scadMal(i) & scadMal(i + 1)

                'Saltamos el caracter 
                i += 1

            Else
                scadBien &= Chr(32) & scadMal(i)
            End If
Siguiente:
            i += 1
        End While

        Return scadBien.Trim
    End Function
    ''' <summary>
    ''' Trims and repairs one known split reading, "MAR IR", to "MARIA".
    ''' </summary>
    Public Function ArreglarDoblesEspaciosConocidos(ByVal scad As String) As String
        Dim strcad As String = scad.Trim

        'Arreglamos caracteres entre letras consonantes
        strcad = strcad.Replace("MAR IR", "MARIA")

        Return strcad
    End Function

    ''' <summary>
    ''' Known noise for place-name lines: listed prefixes and exact strings, anything IsNumeric
    ''' accepts, text containing "IIII" or "WMH", or two or more W anywhere. "WWA" is noise, while a
    ''' line with a single W is not.
    ''' </summary>
    Public Function EsCadenaBasuraConocidaLocalidad(ByVal strLinea As String) As Boolean
        If strLinea.StartsWith("MISG") OrElse strLinea.StartsWith("WIQA") OrElse strLinea.StartsWith("HBMN") OrElse strLinea.StartsWith("MWSS") OrElse strLinea.StartsWith("SOSJ") OrElse strLinea.StartsWith("ÍÍV6") _
             OrElse strLinea = "AIAND" OrElse strLinea = "ILAM" OrElse strLinea = "SIZI" Then
            Return True
        ElseIf IsNumeric(strLinea) Then
            Return True
        ElseIf strLinea.Contains("IIII") OrElse strLinea.Contains("WMH") Then
            Return True
        Else
            Dim intCont As Integer = strLinea.IndexOf("W", 0)
            If intCont >= 0 Then
                intCont = strLinea.IndexOf("W", intCont + 1)
                If intCont >= 0 Then
                    Return True
                End If
            End If

            Return False
        End If

    End Function

    ''' <summary>
    ''' When the second-to-last character of the untrimmed input is a space, the last character is
    ''' dropped: "SMITH J" gives "SMITH". Because the check is made before trimming, trailing spaces
    ''' change which character is tested, and input shorter than two characters raises.
    ''' </summary>
    Public Function ArreglarLetraSolaFinalApellidosPConducirExtranjeros(ByVal scad As String) As String
        Dim strcad As String = scad.Trim
        If scad(scad.Length - 2) = Chr(32) Then
            Return scad.Substring(0, scad.Length - 2).Trim
        Else
            Return strcad
        End If
    End Function

    ''' <summary>
    ''' Same rules as EsCadenaSoloLetras, applied to digits: spaces, CR and LF are ignored, null or
    ''' empty gives False, and all-space text gives True. Char.IsDigit accepts any Unicode decimal
    ''' digit, not only 0-9.
    ''' </summary>
    Public Function EsCadenaSoloNumeros(ByVal strcad As String) As Boolean
        If String.IsNullOrEmpty(strcad) Then Return False

        strcad = strcad.Replace(Chr(32), "")
        For i As Integer = 0 To strcad.Length - 1
            If Not Char.IsDigit(strcad, i) AndAlso strcad.Substring(i, 1) <> Chr(Keys.Return) AndAlso strcad.Substring(i, 1) <> Chr(Keys.LineFeed) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' True only for two exact strings; anything else, null included, gives False.
    ''' </summary>
    Public Function EsNombreApellidosExtranjeroconIVI(ByVal strcad As String) As Boolean
        If String.IsNullOrEmpty(strcad) Then Return False
        If strcad = "EIVI" OrElse strcad = "KIVIMAEKI" Then
            Return True
        Else
            Return False
        End If
    End Function

    'Funcion para eliminar basura de las cadenas procedentes del OCR en la primera columna de la cara posterior
    Public Function LimpiarArrayOCRColumnaTituloeDni30B(ByVal arrOrig() As String) As String()
        Dim arrLimpio() As String = Nothing
        Dim arrSplit() As String = Nothing
        Dim intNum As Integer = 0

        ReDim arrLimpio(arrOrig.GetUpperBound(0))

        For i As Integer = 0 To arrOrig.GetUpperBound(0)
            If Not IsNothing(arrOrig(i)) Then
                If arrOrig(i).IndexOf("<") >= 0 Then
                    If arrOrig(i).Length > 30 AndAlso arrOrig(i).IndexOf(" ") = 1 AndAlso IsNumeric(arrOrig(i).Substring(0, 1)) Then
                        arrLimpio(i) = arrOrig(i).Substring(2, arrOrig(i).Length - 2).Trim
                    Else
                        arrLimpio(i) = arrOrig(i)
                    End If
                Else
                    'Hay casos en los que la línea empieza por un QZT extraño
                    If arrOrig(i).Length > 4 AndAlso arrOrig(i).StartsWith("QZT ") Then
                        arrLimpio(i) = arrOrig(i).Substring(4, arrOrig(i).Length - 4).Trim
                        Continue For
                    End If

                    intNum = arrOrig(i).IndexOf("/", 0)
                    'Vamos a ver si sólo hay letras al principio
                    If EsCadenaCorrectaSoloLetras(arrOrig(i).Replace("/", "")) AndAlso (arrOrig(i).Length < 2 OrElse arrOrig(i).Substring(1, 1) <> Chr(32)) Then
                        arrLimpio(i) = arrOrig(i)
                        Continue For
                    ElseIf intNum < 3 AndAlso intNum > 0 AndAlso i > 0 AndAlso intNum < arrOrig(i).Length Then
                        'Puede ser que el lector OCR haya cogido nombres y apellidos sin pasar por 0

                        intNum = arrOrig(i).IndexOf(Chr(32), intNum)
                        If intNum > 0 Then
                            arrLimpio(i) = arrOrig(i).Substring(intNum, arrOrig(i).Length - intNum).Trim
                        Else
                            arrLimpio(i) = arrOrig(i)
                        End If

                        Continue For
                    End If

                    arrSplit = arrOrig(i).Split(" ")

                    ' And binds tighter than Or. The line is therefore kept when its first word is
                    ' longer than two characters and all letters with a vowel, or when the line
                    ' has no space.
                    If EsCadenaSoloLetras(arrSplit(0)) AndAlso Not EsCadenaSoloLetrasConsonantes(arrSplit(0)) AndAlso arrSplit(0).Length > 2 Or arrSplit.Length = 1 Then
                        arrLimpio(i) = arrOrig(i)
                        Continue For
                    End If

                    If arrSplit(0).Length >= 1 OrElse IsNumeric(arrSplit(0)) Then

                        If i = 0 AndAlso arrSplit(0) = "0" Then
                            arrLimpio(i) = arrOrig(i)
                            Continue For
                        End If
                        If i >= 0 AndAlso arrSplit(0) = "C" Then
                            arrLimpio(i) = arrOrig(i)
                            Continue For
                        End If

                        If i >= 0 AndAlso arrSplit(0).Length >= 4 AndAlso Char.IsNumber(arrSplit(0).Substring(0, 1)) AndAlso EsCadenaSoloLetras(arrSplit(0).Substring(1, arrSplit(0).Length - 1)) Then
                            arrLimpio(i) = arrOrig(i).Substring(1, arrOrig(i).Length - 1)
                            Continue For
                        End If

                        'Si se go va a procesar la respuesta obtenida no la original para que esté correcto

                        If arrOrig(i).Length - arrSplit(0).Length > 4 Then

                            arrLimpio(i) = arrOrig(i).Substring(arrSplit(0).Length, arrOrig(i).Length - arrSplit(0).Length).Trim()

                            arrSplit = arrLimpio(i).Split(" ")
                            If Not IsNumeric(arrSplit(0)) AndAlso Not EsCadenaSoloLetrasConsonantes(arrSplit(0)) Then
                                arrLimpio(i) = arrLimpio(i)
                                Continue For
                            End If

                            arrLimpio(i) = arrLimpio(i).Substring(arrSplit(0).Length, arrLimpio(i).Length - arrSplit(0).Length).Trim
                        Else
                            arrLimpio(i) = arrOrig(i)
                        End If
                    Else
                        arrLimpio(i) = arrOrig(i)
                    End If

                End If
            End If
        Next

        Return arrLimpio
    End Function



    ''' <summary>
    ''' Same trailing-digit removal as LimpiarNumeroFinalPadres_DniB with one difference: a
    ''' letters-only last word is kept unless it is a lone "I", which is dropped, so "LUIS / ANA I"
    ''' gives "LUIS / ANA".
    ''' </summary>
    Public Function LimpiarNumeroFinalPadres_Dni30B(ByVal strcad As String) As String
        Dim strRetorno As String = strcad.Trim
        Dim strCadenas() As String
        Dim strUltimoCampo As String

        If Not EsCadenaSoloLetras(strRetorno) Then
            strCadenas = strRetorno.Split(" ")
            If IsNumeric(strCadenas(strCadenas.GetUpperBound(0))) Then
                strRetorno = ""
                For i As Integer = 0 To strCadenas.GetUpperBound(0) - 1
                    strRetorno = strRetorno & strCadenas(i) & " "
                Next
            Else
                strUltimoCampo = strCadenas(strCadenas.GetUpperBound(0))
                Dim strCadena2 As String = ""
                If Not EsCadenaSoloLetras(strUltimoCampo) Then
                    For i As Integer = strUltimoCampo.Length - 1 To 0 Step -1
                        If Char.IsLetter(strUltimoCampo(i)) Then
                            strCadena2 = strUltimoCampo.Substring(0, i + 1)
                            Exit For
                        End If
                    Next
                ElseIf strUltimoCampo = "I" Then
                    strCadena2 = ""
                Else
                    strCadena2 = strUltimoCampo
                End If

                strRetorno = ""
                For i As Integer = 0 To strCadenas.GetUpperBound(0) - 1
                    strRetorno = strRetorno & strCadenas(i) & " "
                Next
                strRetorno &= strCadena2
            End If
        End If

        Return strRetorno.Trim

    End Function

    'Funciones para eliminar basura del array procedente del OCR-A
    Public Function LimpiarArrayOCR_eDni30A(ByVal arrOrig() As String) As String()
        Dim arrLimpio() As String = Nothing
        Dim strCad As String
        Dim ContLineas As Integer = 0

        For i As Integer = 0 To arrOrig.GetUpperBound(0)

            strCad = LimpiarCaracteresRaros(arrOrig(i))
            If strCad.Length > 2 Then
                'Buscamos en todas las filas excepto la primera que tenga el formato correcto NS?1XXXXX y "1R" "N1", "M1".
                If strCad.StartsWith("N1") OrElse strCad.StartsWith("1R") OrElse strCad.StartsWith("M1") Then
                    ReDim Preserve arrLimpio(ContLineas)
                    arrLimpio(ContLineas) = strCad.Substring(2, strCad.Length - 2).Trim
                    ContLineas = ContLineas + 1
                    Continue For
                End If
            End If

            'Quitamos la P que corresponde a la fila de tipo de documento
            If strCad.Trim.Length > 5 AndAlso Not EsLineaSexo_eDniCaraA(strCad) AndAlso strCad.Substring(1, 4).Trim = String.Empty Then
                ReDim Preserve arrLimpio(ContLineas)
                arrLimpio(ContLineas) = strCad.Substring(2, strCad.Length - 2).Trim
                ContLineas = ContLineas + 1
            Else
                If Not EsCadenaBasuraConocidaeDNi30A(strCad) Then
                    ReDim Preserve arrLimpio(ContLineas)
                    arrLimpio(ContLineas) = strCad
                    ContLineas = ContLineas + 1
                End If
            End If

        Next

        Return arrLimpio
    End Function

    ''' <summary>
    ''' Keeps each cleaned line that EsCadenaBasuraConocidaePermisoResidenciaCaraB does not flag,
    ''' that is longer than three characters, and that is not made only of digits and spaces.
    ''' Nothing is returned when no line remains.
    ''' </summary>
    Public Function LimpiarArrayOCR_ePermisoRsidenciaDatos(ByVal arrOrig() As String) As String()
        Dim arrLimpio() As String = Nothing
        Dim strCad As String
        Dim ContLineas As Integer = 0

        For i As Integer = 0 To arrOrig.GetUpperBound(0)

            strCad = LimpiarCaracteresRaros(arrOrig(i))
            If EsCadenaBasuraConocidaePermisoResidenciaCaraB(strCad) Then
                Continue For
            End If

            If strCad.Length <= 3 Then
                Continue For
            End If
            If EsCadenaSoloNumeros(strCad) Then
                Continue For
            End If

            ReDim Preserve arrLimpio(ContLineas)
            arrLimpio(ContLineas) = strCad
            ContLineas = ContLineas + 1

        Next

        Return arrLimpio
    End Function

    ''' <summary>
    ''' Flags noise lines by fixed fragments found anywhere in the line, at its start or at its end.
    ''' Every test is case-sensitive and applied to the line as given.
    ''' </summary>
    Public Function EsCadenaBasuraConocidaePermisoResidenciaCaraB(ByVal strLinea As String) As Boolean
        'Los mas cortos
        If strLinea.Contains("ÓREB") OrElse _
           strLinea.Contains("TIII") OrElse _
           strLinea.Contains("5<T") OrElse _
           strLinea.Contains("T1I") OrElse _
           strLinea.Contains("EÓB5") OrElse _
           strLinea.Contains("16 EQ") OrElse _
           strLinea.Contains("1()1") Then
            Return True
        End If

        'Los que empiezan por
        If strLinea.StartsWith("MII") OrElse _
           strLinea.StartsWith("31EF6") OrElse _
           strLinea.StartsWith("12II") OrElse _
           strLinea.StartsWith("2<1R") OrElse _
           strLinea.StartsWith("22II") OrElse _
           strLinea.StartsWith("1AU1<") OrElse _
           strLinea.StartsWith("/4 HH") Then
            Return True
        End If

        'Los que acaban con
        If strLinea.EndsWith("I11EB") Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same kind of fixed-fragment test, plus lines that are only digits once spaces are removed.
    ''' "b2" is compared after removing spaces but "gi2" against the line as given. An empty or
    ''' all-space line is not flagged.
    ''' </summary>
    Public Function EsCadenaBasuraConocidaePermisoResidenciaCaraA(ByVal strLinea As String) As Boolean
        'Los que contienen
        If strLinea.Contains("íééáh") Then
            Return True
        End If

        'Los que empiezan por
        If strLinea.StartsWith("foQájá") OrElse _
           strLinea.StartsWith("Hóé") OrElse _
           strLinea.StartsWith("diSBQQ") OrElse _
           strLinea.StartsWith("firmo") Then

            Return True
        End If

        'Los que acaban con
        If strLinea.EndsWith("á5 W") Then
            Return True
        End If

        Dim strCadena As String = strLinea.Replace(" ", "")
        If EsCadenaSoloNumeros(strCadena) OrElse strCadena = "b2" OrElse strLinea = "gi2" Then
            Return True
        End If

        Return False
    End Function

    'Funciones para eliminar basura del array procedente del OCR-A
    Public Function LimpiarArrayOCR_eDNI40CaraA(ByVal arrOrig() As String) As String()
        Dim arrLimpio() As String = Nothing
        Dim strCad As String
        Dim ContLineas As Integer = 0
        Dim ContLineasIniciales As Integer = 0

        'Quitamos la primera fila si son numeros o si estamos leyendo eMeyu
        Dim strPrimeraFila As String = Trim(arrOrig(0))
        If EsCadenaSoloNumeros(strPrimeraFila) OrElse strPrimeraFila = "MEYÚ" Then
            ContLineasIniciales = 1
        End If

        For i As Integer = ContLineasIniciales To arrOrig.GetUpperBound(0)

            strCad = LimpiarCaracteresRaros(arrOrig(i))
            If strCad.Length <= 2 OrElse EsCadenaBasuraConocidaeDNi40A(strCad) Then
                Continue For
            Else
                Dim strCad2 As String = strCad.Replace(" ", "")
                If strCad2.Length < 8 AndAlso EsCadenaSoloNumeros(strCad2) Then
                    Continue For
                Else
                    ReDim Preserve arrLimpio(ContLineas)
                    arrLimpio(ContLineas) = strCad
                    ContLineas = ContLineas + 1
                End If
            End If
        Next

        Return arrLimpio
    End Function

    ''' <summary>
    ''' Flags noise by listed prefixes, one suffix and exact strings, by any text of two characters
    ''' or less other than "PI", and by a few more exact strings compared after removing spaces.
    ''' </summary>
    Public Function EsCadenaBasuraConocidaeDNi40A(ByVal strLinea As String) As Boolean
        'Los más cortos.
        If strLinea.StartsWith("CJJ1") OrElse strLinea.StartsWith("IIII") OrElse strLinea.StartsWith("IMIIH") Then
            Return True
        ElseIf strLinea.EndsWith("1W33") Then
            Return True
        ElseIf strLinea = "MEYÚ" OrElse strLinea = "HKH" Then
            Return True
        ElseIf strLinea.Length <= 2 AndAlso strLinea <> "PI" Then
            Return True
        Else
            strLinea = strLinea.Replace(Chr(32), "")
            If strLinea = "MIW" Then
                Return True
            ElseIf strLinea = "1II" OrElse strLinea = "Q12" OrElse strLinea = "21F" OrElse strLinea = "PR1" Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Keeps each cleaned line of eight or more characters; the junk test it calls returns False
    ''' for every line, so only the length decides what is kept.
    ''' </summary>
    Public Function LimpiarArrayOCR_NIEVerdeCaraA(ByVal arrOrig() As String) As String()
        Dim arrLimpio() As String = Nothing
        Dim strCad As String
        Dim ContLineas As Integer = 0

        For i As Integer = 0 To arrOrig.GetUpperBound(0)
            strCad = LimpiarCaracteresRaros(arrOrig(i))

            'Eliminamos las lineas más cortas
            If EsCadenaBasuraConocidaeNieVerdeCaraA(strCad) OrElse strCad.Length < 8 Then
                Continue For
            End If

            ReDim Preserve arrLimpio(ContLineas)
            arrLimpio(ContLineas) = strCad
            ContLineas = ContLineas + 1

        Next

        Return arrLimpio
    End Function

    Public Function EsCadenaBasuraConocidaeNieVerdeCaraA(ByVal strLinea As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Noise test for LimpiarArrayOCR_eDni30A. The first branches compare the line as given;
    ''' AndAlso binds first, so the QQ...Q shape is one test. Anything of two characters or less
    ''' except "PI" is noise, and the remaining strings are compared after removing spaces.
    ''' </summary>
    Public Function EsCadenaBasuraConocidaeDNi30A(ByVal strLinea As String) As Boolean
        If strLinea.StartsWith("QQ") AndAlso strLinea.EndsWith("Q") OrElse strLinea.StartsWith("LUUUUI") OrElse strLinea = "/Q" OrElse strLinea = "HUB" OrElse strLinea = "LJI" Then
            Return True
        ElseIf strLinea = "UÍIMMH" OrElse strLinea = "UMMW" OrElse strLinea = "HQMW" OrElse strLinea = "PSJ0Q" Then
            Return True
        ElseIf strLinea = "DDID" OrElse strLinea = "1I" OrElse strLinea = "WN" OrElse strLinea = "UOS" OrElse strLinea = "GA Q" OrElse strLinea = "G9  U9" Then
            Return True
        ElseIf strLinea = "E F" OrElse strLinea = "ZOZN" Then
            Return True
        ElseIf strLinea.Length <= 2 AndAlso strLinea <> "PI" Then
            Return True
        Else
            strLinea = strLinea.Replace(Chr(32), "")
            If strLinea = "//" OrElse strLinea = "ÑNN" OrElse strLinea = "MÑWW" OrElse strLinea = "WQ" OrElse strLinea = "MNC" OrElse strLinea = "UAH" Then
                Return True
            ElseIf strLinea = "5IPQ" OrElse strLinea = "EL" OrElse strLinea = "I92M" OrElse strLinea = "IITQ" OrElse strLinea = "I126M" Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Works like LimpiarArrayOCR for "EEE", one-character and short numeric lines. A longer line
    ''' over five characters not recognised by EsLineaSexo_eDniCaraA loses its first two characters
    ''' when characters 1 to 4 are blank. Failing that, a first word with non-letters is dropped
    ''' ("X1 GARCIA" gives "GARCIA"), or letter-by-letter spacing is removed. Other four- and
    ''' five-character lines are kept as they are.
    ''' </summary>
    Public Function LimpiarArrayOCReDniCaraA(ByVal arrOrig() As String) As String()
        Dim arrLimpio() As String = Nothing
        Dim strCad As String
        Dim ContLineas As Integer = 0

        For i As Integer = 0 To arrOrig.GetUpperBound(0)

            strCad = LimpiarCaracteresRaros(arrOrig(i))
            If strCad <> "EEE" AndAlso strCad.Length > 1 Then
                If strCad.Length < 4 Then
                    If Not IsNumeric(strCad) Then
                        ReDim Preserve arrLimpio(ContLineas)
                        arrLimpio(ContLineas) = strCad
                        ContLineas = ContLineas + 1

                    End If
                Else
                    'Es una cadena. Eliminemos los caracteres raros.
                    If strCad.Trim.Length > 5 AndAlso Not EsLineaSexo_eDniCaraA(strCad) Then
                        'Me quedo sólo con las P. Omito el sexo 
                        Dim intEs As Integer = strCad.IndexOf(Chr(32), 0)
                        If strCad.Substring(1, 4).Trim = String.Empty Then
                            strCad = strCad.Substring(2, strCad.Length - 2).Trim
                        ElseIf intEs > 0 AndAlso Not EsCadenaSoloLetras(strCad.Substring(0, intEs).Trim()) Then
                            strCad = strCad.Substring(intEs, strCad.Length - intEs).Trim

                        ElseIf EsLeidoConEspacios(strCad) Then
                            strCad = strCad.Replace(Chr(32), "")
                        End If
                    End If
                    ReDim Preserve arrLimpio(ContLineas)
                    arrLimpio(ContLineas) = strCad
                    ContLineas = ContLineas + 1

                End If
            End If
        Next

        Return arrLimpio
    End Function

    ''' <summary>
    ''' Funcion que nos indica si el numero de soporte leido lo es por formato. Se fija en que los tres primeros digitos sean letras y en que los seis últimos sean los primeros numeros en caso de homonimia
    ''' por contra.
    ''' </summary>
    ''' <param name="strcad"></param>
    ''' <returns>Booleano que indica si es un numero de soporte por formato</returns>
    ''' <remarks></remarks>
    Public Function EsCadenaNumeroSoportePorFormato(ByVal strcad As String) As Boolean
        Dim bVolver As Boolean = False
        If strcad.Length < 9 Then Return False

        'Nos fijamos en si cumple el formato
        If ArreglarPosibleLetras(strcad.Substring(0, 3)) & ArreglarPosibleNumero(strcad.Substring(3, 6)) = strcad Then
            bVolver = True
        End If

        Return bVolver
    End Function

    ''' <summary>
    ''' Adds the requirement that the first character is "B" before the general format check.
    ''' </summary>
    Public Function EsCadenaNumeroSoportePorFormatoeDNI30(ByVal strcad As String) As Boolean
        If strcad.Length < 9 Then Return False

        If strcad.Substring(0, 1) <> "B" Then
            Return False
        End If

        Return EsCadenaNumeroSoportePorFormato(strcad)
    End Function

    ''' <summary>
    ''' Adds the requirement that the first character is "A" before the general format check.
    ''' </summary>
    Public Function EsCadenaNumeroSoportePorFormatoeDNI20(ByVal strcad As String) As Boolean
        If strcad.Length < 9 Then Return False

        If strcad.Substring(0, 1) <> "A" Then
            Return False
        End If

        Return EsCadenaNumeroSoportePorFormato(strcad)
    End Function

    ''' <summary>
    ''' Función que nos indica si el numero de soporte de un Pasaporte español de Caras A y B
    ''' </summary>
    ''' <param name="strcad"></param>
    ''' <returns>Booleano que indica si es un numero de soporte por formato</returns>
    ''' <remarks></remarks>
    Public Function EsCadenaNumeroSoportePorFormatoPasaporteA(ByVal strcad As String) As Boolean
        Dim bVolver As Boolean = True

        If strcad.Length <> 11 Then Return False

        If strcad.Substring(0, 1) <> "A" Then
            Return False
        End If

        If Not strcad.EndsWith("00") Then
            Return False
        End If

        If Not EsCadenaSoloNumeros(strcad.Substring(1, 10)) Then
            Return False
        End If

        Return bVolver
    End Function

    ''' <summary>
    ''' Función que nos indica si el numero de soporte de un Pasaporte diplomático
    ''' Los dígitos indican el tipo de documento (RE1), el año y los números del 115.000 en adelante .
    ''' El número 1870000140 correspondería al primer pasaporte perteneciente a una persona que lo solicita a través de una embajada u oficina consular en el año 2018.
    ''' </summary>
    ''' <param name="strcad"></param>
    ''' <returns>Booleano que indica si es un numero de soporte por formato</returns>
    ''' <remarks></remarks>
    Public Function EsCadenaNumeroSoportePorFormatoPasaporteRE(ByVal strcad As String) As Boolean
        Dim bVolver As Boolean = True

        If strcad.Length <> 14 Then Return False

        If strcad.Substring(0, 2) <> "RE" Then
            Return False
        End If

        If Not EsCadenaSoloNumeros(strcad.Substring(2, 12)) Then
            Return False
        End If

        Return bVolver
    End Function
End Module
