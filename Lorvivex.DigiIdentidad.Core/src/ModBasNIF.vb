''' <summary>
''' Validates Spanish identity document numbers (DNI/NIF with a check letter, and NIE, whose leading
''' X, Y or Z stands for a digit) and compares them loosely. The check letter comes from a 23-letter
''' table indexed by the number modulo 23. CalcularLetraNif computes it exactly, and CalculaNIF
''' approximates it from the fractional part of a division. ComprobarNumDoc is the main entry point.
''' It splits off one leading and one trailing letter, pads the digits with zeros, and applies
''' per-type rules through EstaEnString and CalcularLetraNif. It reports each rejected format or
''' letter through the ByRef message.
''' </summary>
Module ModBasNIF
    Public Res_CalcularNIF As Integer
    Public Const cteTamDniEN As Integer = 40
    Public Const cteTamNIF As Integer = 9
    Enum TipoDNIEnum
        tDni_DNINIF = 1
        tdni_CIF = 2
        tdni_TResidencia = 3
        tdni_Pasaporte = 4
        tdni_NIE = 5
        tdni_DPaisOrigen = 6
        tdni_SocConst = 7
        tdni_MenorSinIdentidad = 8
        tdni_DniDesconocido = 9
        tdni_Otros = 10
        ' Names the readers use for the kinds above: a Spanish DNI/NIF number or an NIE number.
        DNI = tDni_DNINIF
        eDNI = tDni_DNINIF
        DNI_ESPAÑOL = tDni_DNINIF
        Nacional = tDni_DNINIF
        NIE = tdni_NIE
        TR_NIE_Blanco = tdni_NIE
        eDNI_Extranjero = tdni_NIE
        ' Numbers that may be either kind, or that come from a machine-readable zone: only the
        ' format is checked.
        DNI_NIE = 11
        eDNI_NIE_Estandar = 12
        MRZ = 13
        MRZSinDigValidadores = 14
    End Enum
    Public Function CalculaNIF(ByVal cNif As String) As String
        Dim n0, vcad, NumDoc As Object


        ' Any runtime error jumps to L1, which resumes at L0 and exits with the result never set,
        ' so the caller receives Nothing.
        On Error GoTo L1
        vcad = "TRWAGMYFPDXBNJZSQVHLCKE"
        ' Val reads leading digits and stops at the first non-numeric character, so "123A" gives
        ' 123 and fully non-numeric text gives 0, which selects the first table letter.
        n0 = Val(cNif)

        ' Turns the fractional part of n0/23 into a 1-based table index. For 12345678, n0/23 is
        ' 536768.6086; the fraction times 100 truncates to 60; 60*0.23+0.5 = 14.3 truncates to 14;
        ' adding 1 gives 15, the letter Z, which is the same as 12345678 Mod 23 + 1.
        NumDoc = Int(Int((n0 / 23 - Int(n0 / 23)) * 100) * 0.23 + 0.5) + 1
        CalculaNIF = cNif & Mid(vcad, NumDoc, 1)

        Exit Function
L0:
        Exit Function
L1:
        Resume L0
    End Function

    Public Function ListaLetrasNIE(Optional strSeparador As String = ", ") As String
        ListaLetrasNIE = "X,Y,Z,0"

    End Function
    Public Function CalcularLetraNif(ByVal DNI As Long) As String
        ' The remainder 0..22 plus 1 is the 1-based position in the table; 12345678 Mod 23 = 14
        ' gives position 15, Z. DNI must not be negative, since Mid needs a start of at least 1.
        CalcularLetraNif = Mid("TRWAGMYFPDXBNJZSQVHLCKE", CInt(DNI Mod 23 + 1), 1)
    End Function
    ''' <summary>
    ''' Treats two numbers as equal when they carry the same optional leading letter and the same
    ''' optional trailing letter, and their digits match once leading zeros are removed. For
    ''' example, "X0123456L" equals "X123456L", but "123A" does not equal "123B".
    ''' </summary>
    Public Function CompararNumeros(strDNI1 As String, strDni2 As String) As Boolean
        CompararNumeros = False
        If strDNI1 = strDni2 Then
            CompararNumeros = True
            Exit Function
        End If
        ' Exactly one empty string means no match; two empty strings were already accepted by the
        ' equality test above.
        If Len(strDNI1) = 0 Xor Len(strDni2) = 0 Then
            CompararNumeros = False
            Exit Function
        End If

        Dim strPrimerDig1 As String
        Dim strPrimerDig2 As String
        Dim strUltimoDig1 As String
        Dim strUltimoDig2 As String

        '1º Vemos si el primero es letra o número
        strPrimerDig1 = Left(strDNI1, 1) 'comprobamos el 1er digito
        If Not IsNumeric(strPrimerDig1) Then
            strDNI1 = Mid(strDNI1, 2)
        Else
            strPrimerDig1 = ""
        End If
        strPrimerDig2 = Left(strDni2, 1) 'comprobamos el 1er digito
        If Not IsNumeric(strPrimerDig2) Then
            strDni2 = Mid(strDni2, 2)
        Else
            strPrimerDig2 = ""
        End If

        ' This passes only if both first characters were digits (both cleared to "") or both were
        ' the same non-digit.
        If strPrimerDig1 <> strPrimerDig2 Then
            CompararNumeros = False
            Exit Function
        End If

        '2º Vemos si el último es letra o número
        strUltimoDig1 = Right(strDNI1, 1) 'comprobamos el último digito
        If Not IsNumeric(strUltimoDig1) Then
            strDNI1 = Left(strDNI1, Len(strDNI1) - 1)
        Else
            strUltimoDig1 = ""
        End If
        strUltimoDig2 = Right(strDni2, 1) 'comprobamos el último digito
        If Not IsNumeric(strUltimoDig2) Then
            strDni2 = Left(strDni2, Len(strDni2) - 1)
        Else
            strUltimoDig2 = ""
        End If

        If strUltimoDig1 <> strUltimoDig2 Then
            CompararNumeros = False
            Exit Function
        End If

        '3º Quitar los ceros a la izquierda si los hubiera
        While Left(strDNI1, 1) = "0"
            strDNI1 = Mid(strDNI1, 2)
        End While
        While Left(strDni2, 1) = "0"
            strDni2 = Mid(strDni2, 2)
        End While

        If strDNI1 <> strDni2 Then
            CompararNumeros = False
            Exit Function
        End If

        CompararNumeros = True
    End Function
    Public Function EstaEnString(strLista As String, strItem As String, Optional strSeparador As String = ";") As Boolean

        ' Each item must match whole, with no trimming, so a list written "K; L" does not contain
        ' "L".
        EstaEnString = EstaEnArray(Split(strLista, strSeparador), strItem)

    End Function
    Public Function EstaEnArray(unArray() As String, strItem As String) As Boolean
        Dim bInLista As Boolean = False

        'Tiene que estar en el array
        For Each i As String In unArray
            If i = strItem Then
                bInLista = True
                Exit For
            End If
        Next
        EstaEnArray = bInLista
    End Function

    'Determina una cadena con ceros a la izquierda hasta que llege el tamaño pasado
    Public Function RellenaCerosIzda(vcad As String, plimite As Integer) As String
        Dim i As Integer
        On Error GoTo ErrRellenaCeros
        RellenaCerosIzda = ""
        If Len(vcad) >= plimite Then
            RellenaCerosIzda = vcad
            Exit Function
        End If
        For i = 1 To plimite - Len(vcad)
            vcad = "0" + vcad
        Next i
        RellenaCerosIzda = vcad
EndRellenaCeros:
        On Error Resume Next

        Exit Function
ErrRellenaCeros:

        Resume EndRellenaCeros
        Resume
        Exit Function
    End Function

    Public Function RecalcularLetraNIF(PDNI As String) As String
        ' Controlar la letra del NIF

        Dim cLetraNIF As String
        Dim cNroNIF As String

        On Error GoTo ErrRecalcularLetra

        If String.IsNullOrEmpty(PDNI) Then Return ""
        RecalcularLetraNIF = PDNI
        If PDNI = "" Then Exit Function


        cLetraNIF = Right(PDNI, 1)
        ' Only a numeric last character is sent to ArreglarPosibleLetras; a last character that is
        ' already a letter is kept as is.
        If IsNumeric(cLetraNIF) Then cLetraNIF = ArreglarPosibleLetras(cLetraNIF)

        cNroNIF = Left(PDNI, Len(PDNI) - 1)
        cNroNIF = ArreglarPosibleNumero(cNroNIF)

        PDNI = cNroNIF & cLetraNIF

Endrecalcularletra:
        On Error Resume Next

        ' PDNI is reassigned only after both helper calls succeed, so an error in either of them
        ' returns the input unchanged.
        RecalcularLetraNIF = PDNI
        Exit Function
ErrRecalcularLetra:
        Resume Endrecalcularletra
        Resume

    End Function

    ''' <summary>
    ''' Returns True only when the number passes the format and length checks and the rules for
    ''' intTipoDoc. On failure, strMensajeError usually holds the reason.
    ''' </summary>
    Public Function ComprobarNumDoc(ByVal intTipoDoc As TipoDNIEnum, ByVal strNumDoc As String, Optional ByRef strMensajeError As String = "") As Boolean
        If String.IsNullOrEmpty(strNumDoc) Then Return False
        On Error GoTo ERR_COMPROBACION

        Dim bResultado As Boolean = False
        Dim intBucle As Integer
        Dim strNumero As String
        Dim strInicial As String = ""
        Dim strFinal As String = ""
        Dim strCalculoFinal As String

        'Intentamos sacar hasta 2 letras
        strNumero = strNumDoc
        If Not IsNumeric(Left(strNumero, 1)) Then
            strInicial = Left(strNumero, 1)
            strNumero = Mid(strNumero, 2)
        End If
        ' The length test stops a lone letter such as "K" from having a trailing character
        ' stripped again; the empty remainder then fails the numeric check below.
        If Not IsNumeric(Right(strNumero, 1)) And Len(strNumero) > 0 Then
            strFinal = Right(strNumero, 1)
            strNumero = Mid(strNumero, 1, Len(strNumero) - 1)
        End If
        If Not IsNumeric(strNumero) Then
            bResultado = False
            strMensajeError = "Un DNI/NIF/NIE/CIF debe tener uno de los siguientes formatos:" & vbCrLf &
                            "DNI: dígitos" & vbCrLf &
                            "NIF: dígitos + Letra" & vbCrLf &
                            "NIF: Letra + dígitos + Letra" & vbCrLf &
                            "NIE: X + dígitos + Letra" & vbCrLf &
                            "CIF: Letra + dígitos" & vbCrLf &
                            "CIF: Letra + dígitos + Letra"
        Else
            ' With no letters or one letter, the digits are padded to 8, so "123L" becomes
            ' "00000123" + L. With letters at both ends, they are padded to 7.
            If strInicial = "" And strFinal = "" Then  'No hay letras ni al principio ni al final
                'Rellenamos con ceros a la izquierda hasta llegar a 8
                If Len(strNumero) < 8 Then
                    strNumero = strNumero.PadLeft(8, "0"c)
                ElseIf Len(strNumero) > 8 Then
                    strMensajeError = "Nº de dígitos incorrecto. Un DNI/NIF/CIF/NIE puede tener un máximo de 8 dígitos o 7 si empieza y termina por una letra."
                    bResultado = False
                    GoTo Error_Comprobacion
                End If
            ElseIf strInicial = "" Xor strFinal = "" Then 'Sólo letra inicial o sólo letra final 

                'Rellenamos con ceros a la izquierda hasta llegar a 8
                If Len(strNumero) < 8 Then
                    strNumero = strNumero.PadLeft(8, "0"c)
                ElseIf Len(strNumero) > 8 Then
                    strMensajeError = "Nº de dígitos incorrecto. Un DNI/NIF/CIF/NIE puede tener un máximo de 8 dígitos o 7 si empieza y termina por una letra."
                    bResultado = False
                    GoTo Error_Comprobacion
                End If
            ElseIf strInicial <> "" And strFinal <> "" Then  'Hay letra inicial y final
                'Rellenamos con ceros a la izquierda hasta llegar a 7
                If Len(strNumero) < 7 Then
                    strNumero = strNumero.PadLeft(7, "0"c)
                ElseIf Len(strNumero) > 7 Then
                    strMensajeError = "Nº de dígitos incorrecto. Un DNI/NIF/CIF/NIE puede tener un máximo de 8 dígitos o 7 si empieza y termina por una letra."
                    bResultado = False
                    GoTo Error_Comprobacion
                End If
            End If

            Select Case intTipoDoc
                Case TipoDNIEnum.tDni_DNINIF
                    If strInicial <> "" And Not EstaEnString("K;L;M", strInicial, ";") Then
                        strMensajeError = "Los NIF's deben comenzar con un dígito o por una de las siguientes letras: K, L ó M"
                        bResultado = False
                        GoTo Error_Comprobacion
                    End If
                    ' With an initial letter but no final one, the digits were padded to 8, so
                    ' such numbers are always rejected here.
                    If strInicial <> "" And Len(strNumero) > 7 Then
                        strMensajeError = "Los NIF's que empiezan por una letra pueden tener un máximo de 7 dígitos"
                        bResultado = False
                        GoTo Error_Comprobacion
                    End If
                    If strInicial = "" And strFinal = "" Then 'No hay letras, ni al principio ni al final
                        If Not (Len(strNumero) = 8) Then
                            strMensajeError = "Los DNI's ´deben tener 8 dígitos."
                            bResultado = False
                            GoTo Error_Comprobacion
                        End If
                    End If

                    ' The letter is computed over the padded digits only; for K, L or M numbers,
                    ' the prefix letter takes no part.
                    If strFinal <> "" Then
                        strCalculoFinal = CalcularLetraNif(Val(strNumero))
                        If strFinal <> strCalculoFinal Then
                            strMensajeError = "La letra del NIF no es correcta. Debe ser '" & strCalculoFinal & "'"
                            bResultado = False
                            GoTo Error_Comprobacion
                        End If

                        bResultado = True
                        GoTo Error_Comprobacion
                    Else
                        ' A DNI/NIF type with no final letter returns False without setting any
                        ' message.
                        bResultado = False
                        GoTo Error_Comprobacion
                    End If

                Case TipoDNIEnum.tdni_NIE
                    ' A document whose first character is "0" skips both the X/Y/Z rule and the
                    ' 7-digit limit.
                    If strInicial <> "X" And strInicial <> "Y" And strInicial <> "Z" And strNumDoc.Substring(0, 1) <> "0" Then
                        strMensajeError = "Los NIE's deben empezar por la letra X"
                        bResultado = False
                        GoTo Error_Comprobacion
                    ElseIf Len(strNumero) > 7 And strNumDoc.Substring(0, 1) <> "0" Then
                        strMensajeError = "Nº de caracteres incorrecto. Los NIE's son de la forma: X + 7 dígitos + Letra"
                        bResultado = False
                        GoTo Error_Comprobacion
                    Else

                        Select Case strInicial.ToUpper
                            Case "X", "Y", "Z"
                                'Convertimos a nº la letra inicial: X->0, Y->1, Z->2.
                                intBucle = Asc(strInicial) - 88
                                'Transformamos el valor anterior en un carácter
                                Dim intBucle2 As String
                                intBucle2 = intBucle.ToString
                                ' For "X1234567L", Asc("X") is 88, so the digit 0 is prepended and
                                ' strNumero becomes "01234567".
                                strNumero = intBucle2 + strNumero

                        End Select

                    End If


                    ' Continuing the example, 1234567 Mod 23 = 19 gives position 20, L, so
                    ' "X1234567L" is valid.
                    strCalculoFinal = CalcularLetraNif(Val(strNumero))
                    If strFinal <> strCalculoFinal Then
                        strMensajeError = "La letra del NIE no es correcta. Debe ser '" & strCalculoFinal & "'"
                        bResultado = False
                        GoTo Error_Comprobacion
                    End If
                    bResultado = True
                    GoTo Error_Comprobacion

                ' Every type other than tDni_DNINIF and tdni_NIE is accepted once the format and
                ' length checks above hold.
                Case Else
                    bResultado = True
                    GoTo Error_Comprobacion


            End Select
        End If

Error_Comprobacion:
        On Error Resume Next
        ComprobarNumDoc = bResultado
        Exit Function
ERR_COMPROBACION:
        ' Any runtime error makes the result False; the message keeps whatever was set before the
        ' error.
        intBucle = Err.Number
        bResultado = False
        Resume Error_Comprobacion
        Resume
    End Function

End Module
