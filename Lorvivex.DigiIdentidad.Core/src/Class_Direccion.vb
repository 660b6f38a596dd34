''' <summary>
''' Parses one address line into road type code, road name, number and remaining tokens, scores how
''' far the reading can be trusted in IndiceConfianza, and rebuilds a normalized string in
''' DireccionCorregida. Callers either ask EsDireccionPorEmpezarCodigVia whether the text starts
''' with a recognised road code, or run CorregirDirección for the full parse. Text with no spaces
''' goes through a character-by-character state machine. Spaced text is split into the shared
''' arrpartes array, from which DividirDireccion takes the code, ObtenerNombreVia the name and
''' number, and ObtenerRestoNoCodificado the tail tokens. The helpers write straight into the
''' instance's fields and raise, lower or overwrite the score as a side effect, so their call order
''' decides the final values.
''' </summary>
Friend Class Class_Direccion

#Region "Propiedades"
    ''' <summary>
    ''' Trimmed input that the parse works on; DividirDireccion may rewrite its last two characters,
    ''' and only the slash test and the exception handler read it after that.
    ''' </summary>
    Private Property _Direccion As String
    Private Property CodigoVia As String = ""
    Private Property NombreVia As String = ""
    Private Property NumeroVia As String = ""
    Public Property Bloque As String = ""
    Public Property Escalera As String = ""
    Public Property Piso As String = ""
    Public Property Puerta As String = ""
    Public Property PtoKilometrico As String = ""
    ''' <summary>
    ''' Tail tokens after the number, joined with single spaces; ReconstruirDireccion appends this
    ''' string as it is, so Bloque, Escalera, Piso and Puerta only describe parts of it.
    ''' </summary>
    Private Property RestoNoCodificado As String = ""

    ''' <summary>
    ''' Starts at 100 and is either lowered by fixed penalties or overwritten with 95, 80, 50, 25 or
    ''' 0 by the helpers. None of the part fields are cleared between calls, so a second parse on
    ''' the same instance starts from whatever the first one left.
    ''' </summary>
    Public Property IndiceConfianza As Integer = 100
    Public Property DireccionCorregida As String = ""
    Private Property _DireccionInicial As String = ""
    ''' <summary>
    ''' Token array shared by the spaced-text helpers: ObtenerCodigoVia may replace element 0 with
    ''' the name part of a joined token, and the later helpers read the array by index.
    ''' </summary>
    Dim arrpartes() As String
    ''' <summary>
    ''' Set when the road code was glued to the name in one token, or for the CDE token;
    ''' DividirDireccion and ObtenerNombreVia use it to choose confidence scores.
    ''' </summary>
    Private _CodigoViaJunto As Boolean = False

#End Region

    Public Sub New(Direccion As String)
        _Direccion = Trim(Direccion)
    End Sub

    ''' <summary>
    ''' Comprueba si la cadena empieza por un codigo de via. Se usa para determinar si es el domicilio padres (o de la madre, en este caso),
    ''' y posteriormente separar el NIF de los padres
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Si el indice de confianza da 100 es que es un codigo de via, con lo que es un domicilio</remarks>
    Public Function EsDireccionPorEmpezarCodigVia() As Boolean
        ' Without a space, the state machine runs over the whole text and leaves the score of its
        ' last code test; with spaces, only the first token is tested. Only an exact hit counts,
        ' so a dictionary correction (95) or a nearest match (50) returns False.
        If _Direccion.IndexOf(" ") < 0 Then
            SepararConEspacios()
        Else
            arrpartes = _Direccion.Split(" ")
            ObtenerCodigoVia(Trim(arrpartes(0)))
        End If

        If IndiceConfianza = 100 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub CorregirDirección()

        ' Both copies start as the input, so each early exit and the exception handler leave a
        ' usable DireccionCorregida.
        DireccionCorregida = _Direccion
        _DireccionInicial = _Direccion
        Try
            If _Direccion.IndexOf(" ") < 0 Then
                'Si la direccion totalmente pegada, hay que separar por caracteres 
                SepararConEspacios()
            Else
                ' Text recognised as a parent's address read with stray spaces is split by that
                ' helper instead of at each space.
                If ModFuncionesCadenas.EsDomiclioPadresLeidoConEspacios(_Direccion) Then
                    arrpartes = ModFuncionesCadenas.DividirDomicilioPadresConEspaciosMal(_Direccion)
                Else
                    arrpartes = _Direccion.Split(" ")
                End If


                'cuando la dirección es la del padre o la madre (porque solo tiene espacios)hay que entrar con el array de longitud 1
                ' En los formularios con 2 direcciones, primero comprobamos la madre (mejor fiabilidad), y si es NO
                ' llamamos a esta funcion con el domicilio del padre
                If arrpartes.Length = 1 Then
                    ' Split on a string containing a space always yields at least two items, so a
                    ' single item here comes from the parent-address splitter. The text is
                    ' returned unchanged with zero confidence, and Exit Sub skips the rebuild.
                    DireccionCorregida = _Direccion
                    IndiceConfianza = 0
                    Exit Sub
                Else
                    DividirDireccion()
                End If
            End If

            ' Runs for both paths, because the state machine and DividirDireccion only fill the
            ' part fields and this step joins them.
            ReconstruirDireccion()

            If Not String.IsNullOrEmpty(DireccionCorregida) Then
                ' Exactly one kind of parenthesis present costs 25 points; having both kinds or
                ' neither leaves the score alone.
                If (DireccionCorregida.Contains(")") AndAlso Not DireccionCorregida.Contains("(")) OrElse (Not DireccionCorregida.Contains(")") AndAlso DireccionCorregida.Contains("(")) Then IndiceConfianza -= 25
            End If

            If _DireccionInicial = DireccionCorregida Then
                'Si no hay diferencias, no se baja el indice de confianza
            End If
            ' Stacked penalties can push the score below zero; flooring it here keeps the result
            ' between 0 and 100.
            If IndiceConfianza < 0 Then IndiceConfianza = 0

        Catch ex As Exception
            ' Any exception during parsing returns the working text with zero confidence.
            IndiceConfianza = 0
            DireccionCorregida = _Direccion
        End Try
    End Sub

#Region " FUNCIONES PRIVADAS "
    Private Sub SepararConEspacios()
        ' Single pass over glued text in four steps: growing prefixes are tested as a road code,
        ' then letters form the name until a digit, digits form the number until a letter, and
        ' everything after that is the tail. CMAYOR12B3 gives code C at the first character, name
        ' MAYOR, number 12 and tail B3.
        Dim i As Integer = 0
        Dim c As Char
        Dim iPaso As Integer = 1

        While i <= _Direccion.Length - 1
            c = _Direccion.Chars(i)

            Select Case iPaso
                Case 1  ' ----------------------- PASO 1 Buscamos el codigo del tipo de via ----------------------------------------------------

                    ' Each prefix test may set CodigoVia on a hit; the score is overwritten each
                    ' time, so after four misses it is 0.
                    IndiceConfianza = DecidirCodigoVia(_Direccion.Substring(0, i + 1))
                    If IndiceConfianza > 0 Then
                        iPaso = 2
                    ElseIf i = 3 Then
                        iPaso = 2
                        i = 0
                    End If

                Case 2 ' ----------------------- PASO 2 Buscamos el nombre de la via ----------------------------------------------------------

                    ' A digit only starts the number once some name text exists; a digit met while
                    ' the name is still empty is passed through ArreglarPosibleNumero and stored
                    ' as the name.
                    If Char.IsDigit(c) Then
                        If Not String.IsNullOrEmpty(NombreVia) Then
                            NumeroVia = c
                            iPaso = 3
                        Else
                            NombreVia = ModFuncionesCadenas.ArreglarPosibleNumero(c)
                        End If
                    Else
                        NombreVia = Trim(NombreVia & c)
                    End If

                Case 3 ' ----------------------- PASO 3 Buscamos el numero ------------------------------------------------------------------

                    ' The first letter after the number closes it, and every later character,
                    ' digits included, goes to the tail.
                    If Char.IsLetter(c) Then
                        RestoNoCodificado = c
                        iPaso = 4
                    Else
                        NumeroVia = Trim(NumeroVia & c)
                    End If

                Case 4 ' ----------------------- PASO 4 el resto no codificado --------------------------------------------------------------

                    RestoNoCodificado = Trim(RestoNoCodificado & c)

            End Select
            i += 1
        End While
    End Sub

    Private Sub DividirDireccion()
        Dim i As Integer = 0

        ' The token CDE is read as code C plus the name word DE, so name parsing starts at index 1
        ' and NombreVia already holds DE.
        If Trim(arrpartes(0)) = "CDE" Then
            CodigoVia = "C"
            NombreVia = "DE"
            _CodigoViaJunto = True
            i = 1
        Else
            ' Returns 1 when token 0 was the code alone, or 0 when it was longer than five
            ' characters; element 0 then holds the part after the code, or the unchanged token
            ' when no code was found.
            i = ObtenerCodigoVia(Trim(arrpartes(0)))
        End If

        ' Returns the index of the first token after the number, or -1 when none remain; it never
        ' returns 0 because it always moves past its start index.
        i = ObtenerNombreVia(i)

        If i > 0 Then
            RestoNoCodificado = ObtenerRestoNoCodificado(i)
        Else
            'No hay resto no codificado y no hay numero => indice de confianza
            If _Direccion.EndsWith(" SA") Then
                ' The final SA word becomes 3A only in _Direccion; DireccionCorregida is rebuilt
                ' from the parts, and the 80 set here may still be overwritten below.
                _Direccion = _Direccion.Substring(0, _Direccion.Length - 2) & "3A"
                IndiceConfianza = 80
            End If
            ' The score is replaced rather than lowered: with no tail and no number it becomes 25
            ' when the code was glued on and 80 otherwise; with a number, a name ending in three
            ' floor-like characters such as P02 scores 80.
            If String.IsNullOrEmpty(NumeroVia) Then
                If _CodigoViaJunto Then
                    IndiceConfianza = 25
                Else
                    IndiceConfianza = 80
                End If
            Else
                If NombreVia.Length > 3 Then
                    If EsposiblePiso(NombreVia.Substring(NombreVia.Length - 3, 3)) Then
                        IndiceConfianza = 80
                    End If
                End If
            End If

            ' A slash anywhere in the text overrides all of the above with 25.
            If _Direccion.Contains("/") Then
                IndiceConfianza = 25
            End If

        End If


    End Sub

    Private Function ObtenerCodigoVia(sCad As String) As Integer


        ' Returns the index where the name starts: 1 when the letter-fixed token has five
        ' characters or fewer and is scored by AsignarCodigoVia, and 0 when a longer token was
        ' split or held no code.
        Dim Enc As Boolean = False
        Dim iret As Integer = 1
        sCad = ModFuncionesCadenas.ArreglarPosibleLetras(sCad)
        If sCad.Length > 5 Then '(Solo debe entrar aqui la primera vez)
            'Si hay codigo via y nombre vía todo junto, buscamos el codigo via de mayor a menor longitud (5 a 1)

            For i As Integer = 5 To 1 Step -1
                ' The longest prefix wins. For CMAYOR, the prefixes of five to two characters are
                ' tried first; only if all of them miss does C match, leaving MAYOR in element 0.
                IndiceConfianza = DecidirCodigoVia(sCad.Substring(0, i))
                If IndiceConfianza > 0 Then
                    ' Writing the remainder back lets ObtenerNombreVia start at index 0; both
                    ' public methods split arrpartes before this point.
                    arrpartes(0) = sCad.Substring(i, sCad.Length - i)
                    _CodigoViaJunto = True ' Indicamos si va junto el codigovia con el nombrevia para el calculo del indice de confianza del parsing de via

                    Enc = True
                    iret = 0
                    Exit For
                End If
            Next
            ' With no prefix matching, the score stays 0 from the last test and the whole token is
            ' read as the name.
            If Not Enc Then
                iret = 0
                CodigoVia = ""
            End If
        Else
            AsignarCodigoVia(sCad)
        End If
        Return iret
    End Function
    Private Sub AsignarCodigoVia(sCad As String)
        IndiceConfianza = DecidirCodigoVia(sCad)
        ' An exact hit (100) or a dictionary correction (95) keeps its score. A miss tries, for up
        ' to four characters, the nearest match (50), or else gives 0 with the raw token kept as
        ' the code.
        If IndiceConfianza = 0 Then
            If sCad.Length < 5 Then
                IndiceConfianza = EncontrarMasCercanoCodigoVia(sCad)
                If IndiceConfianza > 0 Then
                    ' Ok, lo encontro
                Else
                    IndiceConfianza = 0
                    ' Si hay codigo vía gana a nombre de vía
                    CodigoVia = sCad
                End If
            Else
                IndiceConfianza = 0
                CodigoVia = sCad
            End If
        End If

    End Sub

    ''' <summary>
    ''' Traduce la cadena pasada como codigo de via (bien o la corrija)
    ''' </summary>
    ''' <param name="sCad">String. </param>
    ''' <returns>Integer con el indice de confianza</returns>
    ''' <remarks></remarks>
    Private Function DecidirCodigoVia(sCad As String) As Integer

        ' Only a hit writes CodigoVia; a miss returns 0 and keeps any code stored by an earlier
        ' call. D and G are mapped to C at full score rather than as corrections.
        If String.IsNullOrEmpty(sCad) Then
            Return 0
        ElseIf (sCad = "C" OrElse sCad = "V") Then
            CodigoVia = sCad
            Return 100
        ElseIf sCad = "D" OrElse sCad = "G" Then ' 'G' suele ser un 'C'
            CodigoVia = "C"
            Return 100
        ElseIf Diccionarios.Vias.ExisteClave(sCad) Then
            CodigoVia = sCad
            Return 100
        Else
            'Si no es un codigo via, PROBAMOS CON CORRECCIONES
            Dim vcor As String = Diccionarios.Vias.ObtenerCorreccion(sCad)
            If Not String.IsNullOrEmpty(vcor) Then
                CodigoVia = vcor
                Return 95
            Else
                'No ha encontrado ni corrección
                Return 0
            End If
        End If
    End Function

    Private Function EncontrarMasCercanoCodigoVia(sCad As String) As Integer
        Dim vcor As String
        ' An article clears any stored code and stops, so it is never matched to the nearest road
        ' type.
        If ModExpresionesRegulares.EsArticulo(sCad) Then
            CodigoVia = ""
            Return 0
        End If
        ' Comenzamos por buscar los que empiezan por xxxx (mínimo 3 letras)
        vcor = Diccionarios.Vias.PrimeraCorreccionProbableConMismoPrincipio(sCad)

        ' A match on the start is preferred over one on the end; either scores 50.
        If Not String.IsNullOrEmpty(vcor) Then
            CodigoVia = vcor
            Return 50
        Else
            'Seguimos con los que acaban en xxxx
            vcor = Diccionarios.Vias.PrimeraCorreccionProbableConMismoFinal(sCad)
            If Not String.IsNullOrEmpty(vcor) Then
                CodigoVia = vcor
                Return 50
            End If
        End If

        Return 0
    End Function

    Private Function ObtenerNombreVia(intIndiceArray As Integer) As Integer
        Dim snombreVia As String
        Dim stemp As String

        Dim ipos As Integer = intIndiceArray
        ' Reads the name from intIndiceArray onward, word by word, until a token is taken as the
        ' number, and writes NumeroVia and NombreVia directly.
        Dim ifin As String = arrpartes.GetUpperBound(0)
        snombreVia = arrpartes(ipos)

        ' Idenficamos si es el primer elemento del nombre de vía
        If Not ModFuncionesCadenas.EsCadenaSoloLetras(snombreVia) Then
            If Not String.IsNullOrEmpty(snombreVia) AndAlso snombreVia.Length > 2 Then
                ' A first token such as MAYOR12 carries its own number: one or two trailing digits
                ' go to NumeroVia, the letters are fixed, NombreVia is overwritten, and the method
                ' returns at once with a 5-point penalty.
                If Char.IsDigit(snombreVia.Chars(snombreVia.Length - 1)) And snombreVia.Length > 3 Then
                    NumeroVia = snombreVia.Chars(snombreVia.Length - 1)
                    snombreVia = snombreVia.Substring(0, snombreVia.Length - 1)
                    If Char.IsDigit(snombreVia.Chars(snombreVia.Length - 1)) Then
                        NumeroVia = snombreVia.Chars(snombreVia.Length - 1) & NumeroVia
                        snombreVia = ModFuncionesCadenas.ArreglarPosibleLetras(snombreVia.Substring(0, snombreVia.Length - 1))
                    Else
                        snombreVia = ModFuncionesCadenas.ArreglarPosibleLetras(snombreVia)
                    End If
                    ipos += 1
                    NombreVia = snombreVia
                    If ipos > ifin Then ipos = -1
                    IndiceConfianza -= 5
                    Return ipos
                Else
                    ' Other mixed first tokens longer than two characters are letter-fixed, and
                    ' the score is set to 25.
                    snombreVia = ModFuncionesCadenas.ArreglarPosibleLetras(snombreVia)
                    IndiceConfianza = 25
                End If
            End If
        End If
        ipos += 1
        While ipos <= ifin

            stemp = arrpartes(ipos)
            If Not String.IsNullOrEmpty(stemp) Then
                If IsNumeric(stemp) Then
                    NumeroVia = Trim(NumeroVia & " " & stemp)
                    ipos += 1
                    Exit While
                ElseIf stemp.Length = 1 Then
                    ' A lone character followed by a plain number and then a floor-like token
                    ' stays in the name, because the number comes next: J in J 5 P02.
                    If (ipos <= ifin - 2) AndAlso Not IsNumeric(stemp) AndAlso IsNumeric(arrpartes(ipos + 1)) AndAlso EsposiblePiso(arrpartes(ipos + 1)) = False AndAlso EsposiblePiso(arrpartes(ipos + 2)) Then
                        snombreVia &= " " & stemp
                    Else
                        If stemp = "O" Or stemp = "G" Then
                            stemp = 6
                        ElseIf stemp = "L" Then
                            stemp = 4
                        End If
                        If stemp = "Y" OrElse stemp = "I" OrElse stemp = "A" Then
                            snombreVia &= " " & stemp
                        Else
                            ' A character that ArreglarPosibleNumero makes numeric becomes the
                            ' number at score 25; otherwise it joins the name.
                            stemp = ModFuncionesCadenas.ArreglarPosibleNumero(stemp)
                            If IsNumeric(stemp) Then
                                IndiceConfianza = 25
                                NumeroVia = stemp
                                ipos += 1
                                Exit While
                            Else
                                snombreVia &= " " & stemp
                            End If
                        End If
                    End If
                ElseIf stemp <> "UUZ" AndAlso ModFuncionesCadenas.EsCadenaSoloLetras(stemp.Replace("(", "").Replace(")", "")) Then
                    ' A two-letter word just before a floor-like token is tried as a misread
                    ' number through ArreglarPosiblePiso.
                    If stemp.Length = 2 AndAlso ipos < ifin AndAlso EsposiblePiso(arrpartes(ipos + 1)) Then
                        stemp = ArreglarPosiblePiso(stemp)
                        If IsNumeric(stemp) Then
                            IndiceConfianza = 25
                            NumeroVia = stemp
                            ipos += 1
                            Exit While
                        Else
                            snombreVia &= " " & stemp
                        End If
                    Else
                        snombreVia &= " " & stemp

                    End If
                Else
                    ' Short mixed tokens, and UUZ, which is kept out of the letters branch, are
                    ' read as numbers when possible. In ArreglarPosiblePiso, UUZ turns Z into 2
                    ' and U into 0, giving 002 as the number and a 5-point penalty.
                    If stemp.Length < 4 Then
                        ' A two-character token before a floor-like one becomes the number without
                        ' checking that the fix made it numeric.
                        If stemp.Length = 2 AndAlso ipos < ifin AndAlso EsposiblePiso(arrpartes(ipos + 1)) Then
                            NumeroVia = ModFuncionesCadenas.ArreglarPosibleNumero(stemp)
                            ipos += 1
                            Exit While
                        End If
                        stemp = ArreglarPosiblePiso(stemp)
                        If IsNumeric(stemp) Then
                            NumeroVia = stemp
                            ipos += 1
                            Exit While
                        Else
                            snombreVia &= " " & stemp
                        End If
                    ElseIf _CodigoViaJunto OrElse (ContienePosiblePiso(stemp) AndAlso ipos = ifin) Then
                        If ContienePosiblePiso(stemp) OrElse ModFuncionesCadenas.EsCadenaSoloNumeros(Right(stemp, 1)) Then
                            stemp = SepararConEspaciosNombreResto(stemp)
                            ' SE ASUME QUE ES VALIDO
                            IndiceConfianza = 80
                            snombreVia &= " " & stemp
                        Else
                            IndiceConfianza = 25
                            snombreVia &= " " & stemp
                        End If
                    Else
                        ' Any other long mixed token is letter-fixed, kept in the name, and drops
                        ' the score to 25.
                        stemp = ModFuncionesCadenas.ArreglarPosibleLetras(stemp)
                        IndiceConfianza = 25
                        snombreVia &= " " & stemp
                    End If

                End If
            End If
            ipos += 1
        End While

        ' Appending keeps the DE preset by the CDE case.
        If Not String.IsNullOrEmpty(NombreVia) Then
            NombreVia &= " " & Trim(snombreVia)
        Else
            NombreVia = Trim(snombreVia)
        End If

        If ipos > ifin Then ipos = -1
        Return ipos
    End Function

    Private Function ObtenerRestoNoCodificadoAnterior(iIndice As Integer) As String
        ' Joins the tokens from iIndice to the end, passing non-numeric floor-like tokens through
        ' ArreglarPosiblePiso; it fills none of Bloque, Escalera, Piso or Puerta.
        Dim sRetorno As String = ""
        Dim stemp As String = ""
        For i As Integer = iIndice To arrpartes.GetUpperBound(0)
            stemp = arrpartes(i)
            If (stemp.Length = 3 Or stemp.Length = 4) Then
                If Not IsNumeric(stemp) Then
                    If ModFuncionesCadenas.EsCadenaSoloLetras(stemp) = False Or (stemp.StartsWith("P")) Then
                        stemp = ArreglarPosiblePiso(stemp)
                    End If

                ElseIf i = iIndice Then
                    ' A 3- or 4-character numeric token in the first position goes through
                    ' ArreglarPosibleNumero when it is not letters-only.
                    If Not ModFuncionesCadenas.EsCadenaSoloLetras(stemp) Then stemp = ModFuncionesCadenas.ArreglarPosibleNumero(stemp)
                End If
            End If

            sRetorno &= " " & stemp
        Next
        sRetorno = Trim(sRetorno)

        Return sRetorno
    End Function

    Private Function ObtenerRestoNoCodificado(iIndice As Integer) As String
        ' Walks the tail in upper case, puts each recognised token into the first part field still
        ' empty, and returns every token, fixed where a fix applied, joined by spaces. For P02 B,
        ' P02 becomes Piso and B becomes Puerta.
        Dim sRetorno As String = ""
        Dim stemp As String = ""

        For i As Integer = iIndice To arrpartes.GetUpperBound(0)
            stemp = arrpartes(i).ToUpper
            ' Only the first floor-like token becomes Piso; later ones fall through to the other
            ' tests.
            If String.IsNullOrEmpty(Piso) AndAlso EsposiblePiso(stemp) Then
                stemp = ArreglarPosiblePiso(stemp)
                Piso = stemp
            ElseIf String.IsNullOrEmpty(Piso) AndAlso (stemp.Length = 3 Or stemp.Length = 4) AndAlso i = iIndice AndAlso Not ModFuncionesCadenas.EsCadenaSoloLetras(stemp) Then
                stemp = ModFuncionesCadenas.ArreglarPosibleNumero(stemp)
                Bloque = stemp
            ElseIf (stemp = "IZ" OrElse stemp = "DR") OrElse (stemp.Length = 2 AndAlso stemp.StartsWith("E")) Then
                If String.IsNullOrEmpty(Escalera) Then
                    Escalera = stemp
                Else
                    ' El resto(sin procesar) hasta aqui
                End If
            ElseIf stemp.Length = 1 Then
                If String.IsNullOrEmpty(Puerta) AndAlso ModFuncionesCadenas.EsCadenaSoloLetras(stemp) Then
                    Puerta = stemp
                ElseIf String.IsNullOrEmpty(Puerta) AndAlso ModFuncionesCadenas.EsCadenaSoloNumeros(stemp) Then
                    Puerta = stemp
                ElseIf String.IsNullOrEmpty(Piso) AndAlso Not ModFuncionesCadenas.EsCadenaSoloLetras(stemp) Then
                    Piso = stemp
                ElseIf String.IsNullOrEmpty(Bloque) AndAlso Not ModFuncionesCadenas.EsCadenaSoloLetras(stemp) Then
                    stemp = ModFuncionesCadenas.ArreglarPosibleNumero(stemp)
                    Bloque = stemp
                End If
            End If
            sRetorno &= " " & stemp
        Next

        sRetorno = Trim(sRetorno)

        Return sRetorno
    End Function

    Private Sub ReconstruirDireccion()
        Dim sDir As String = ""

        ' The dictionary pass runs first, so the joined string and the vowel check both see the
        ' corrected name. Trimming each join drops empty parts: code C, name MAYOR, no number and
        ' tail B give C MAYOR B.
        ArreglarNombreViaDiccionarios()
        sDir = Trim(CodigoVia & " " & NombreVia)
        sDir = Trim(sDir & " " & NumeroVia)
        sDir = Trim(sDir & " " & RestoNoCodificado)
        If Not String.IsNullOrEmpty(NombreVia) Then
            ' A name rejected for vowel runs costs 25 points but is still used.
            If ModFuncionesCadenas.EsCadenaNoValidaVariasVocalesSeguidas(NombreVia) Then
                IndiceConfianza -= 25
            End If
        End If
        DireccionCorregida = sDir

    End Sub


    Private Function ArreglarPosiblePiso(sPiso As String) As String
        Dim sPseudoPiso As String

        ' Multi-letter patterns are replaced before the single-letter swaps because those swaps
        ' alone would read some tokens differently: PCI2 becomes P02 here, while the single swaps
        ' alone would give P012.
        sPseudoPiso = sPiso
        If sPseudoPiso = "PBJ" Then
            Return sPiso
        End If

        sPseudoPiso = sPseudoPiso.Replace("PUO", "P06")
        sPseudoPiso = sPseudoPiso.Replace("P00", "P06")
        sPseudoPiso = sPseudoPiso.Replace("POO", "P06")

        sPseudoPiso = sPseudoPiso.Replace("POL", "P04")
        sPseudoPiso = sPseudoPiso.Replace("P0L", "P04")
        sPseudoPiso = sPseudoPiso.Replace("POÍ", "P04")
        sPseudoPiso = sPseudoPiso.Replace("PCI2", "P02")
        sPseudoPiso = sPseudoPiso.Replace("PU2", "P02")
        sPseudoPiso = sPseudoPiso.Replace("PU4", "P04")
        sPseudoPiso = sPseudoPiso.Replace("PU6", "P06")
        sPseudoPiso = sPseudoPiso.Replace("PUB", "P08")
        ' Only the exact token PDA maps to P04, at a 15-point cost.
        If sPseudoPiso = "PDA" Then
            sPseudoPiso = sPseudoPiso.Replace("PDA", "P04")
            IndiceConfianza -= 15
        End If
        sPseudoPiso = sPseudoPiso.Replace("O", "0")
        sPseudoPiso = sPseudoPiso.Replace("F", "P")
        sPseudoPiso = sPseudoPiso.Replace("Ú", "0")

        sPseudoPiso = sPseudoPiso.Replace("Q", "0")
        sPseudoPiso = sPseudoPiso.Replace("Z", "2")
        sPseudoPiso = sPseudoPiso.Replace("Ò", "0")
        sPseudoPiso = sPseudoPiso.Replace("Ù", "0")
        sPseudoPiso = sPseudoPiso.Replace("M", "4")
        sPseudoPiso = sPseudoPiso.Replace("E", "2")
        sPseudoPiso = sPseudoPiso.Replace("C", "0")

        ' Only the swaps after this snapshot cost the 5-point penalty. P0S passes the first group
        ' unchanged, then S becomes 5, so P05 is returned and the score drops by 5.
        Dim sPisoLeido As String = sPseudoPiso

        ' B becomes 8 only when the token ends in B, and then every B in the token is replaced.
        If sPseudoPiso.EndsWith("B") Then
            sPseudoPiso = sPseudoPiso.Replace("B", "8")
        End If
        sPseudoPiso = sPseudoPiso.Replace("Ó", "6")
        sPseudoPiso = sPseudoPiso.Replace("S", "5")
        sPseudoPiso = sPseudoPiso.Replace("L", "4")
        sPseudoPiso = sPseudoPiso.Replace("G", "0")
        sPseudoPiso = sPseudoPiso.Replace("/", "7")
        sPseudoPiso = sPseudoPiso.Replace("T", "7")
        sPseudoPiso = sPseudoPiso.Replace("I", "1")

        ' A leading A is kept; any other A becomes 1.
        If Not sPseudoPiso.StartsWith("A") Then
            sPseudoPiso = sPseudoPiso.Replace("A", "1")
        End If

        sPseudoPiso = sPseudoPiso.Replace("Í", "1")
        sPseudoPiso = sPseudoPiso.Replace("U", "0")
        sPseudoPiso = sPseudoPiso.Replace("D", "0")


        If sPisoLeido <> sPseudoPiso Then IndiceConfianza -= 5

        Return sPseudoPiso


    End Function


    Private Sub ArreglarNombreViaDiccionarios()
        ' Runs only for names longer than two characters that contain an H. Each word with an H
        ' gets Cambiar_H_por_M and then the first correction found in the proper-name, surname,
        ' province, country, large-city and locality dictionaries, tried in that order.
        Dim stemp As String = NombreVia

        If stemp.Length > 2 AndAlso stemp.Contains("H") Then
            Dim sval As String = ""
            Dim arrvalores() As String
            If stemp.Contains(" ") Then arrvalores = stemp.Split(" ") Else ReDim arrvalores(0) : arrvalores(0) = stemp
            NombreVia = String.Empty
            For i As Integer = 0 To arrvalores.GetUpperBound(0)
                stemp = arrvalores(i).Trim
                ' Words of one character are dropped from the rebuilt name.
                If stemp.Length > 1 Then
                    If stemp.Contains("H") Then
                        stemp = ModFuncionesCadenas.Cambiar_H_por_M(stemp)
                        sval = Diccionarios.NombresPropios.ObtenerCorreccion(stemp)
                        If sval <> String.Empty Then
                            NombreVia &= " " & sval
                        Else
                            sval = Diccionarios.Apellidos.ObtenerCorreccion(stemp)
                            If sval <> String.Empty Then
                                NombreVia &= " " & sval
                            Else
                                sval = Diccionarios.Provincias.ObtenerCorreccion(stemp)
                                If sval <> String.Empty Then
                                    NombreVia &= " " & sval
                                Else
                                    sval = Diccionarios.Paises.ObtenerCorreccion(stemp)
                                    If sval <> String.Empty Then
                                        NombreVia &= " " & sval
                                    Else
                                        sval = Diccionarios.GrandesCiudades.ObtenerCorreccion(stemp)
                                        If sval <> String.Empty Then
                                            NombreVia &= " " & sval
                                        Else
                                            sval = Diccionarios.Localidades.ObtenerCorreccion(stemp)
                                            If sval <> String.Empty Then
                                                NombreVia &= " " & sval
                                            Else
                                                ' With no correction, the word goes back as read,
                                                ' not in its H-changed form.
                                                NombreVia &= " " & arrvalores(i)
                                            End If

                                        End If
                                    End If

                                End If
                            End If
                        End If
                    Else
                        NombreVia &= " " & arrvalores(i)
                    End If
                End If
            Next
            NombreVia = NombreVia.Trim
        End If
    End Sub

    Private Function EsposiblePiso(stemp As String) As Boolean
        ' Floor-like means three or four characters, not a number, and either holding a non-letter
        ' or starting with P: P02 and PBJ qualify, but 123 and CAL do not.
        If (stemp.Length = 3 Or stemp.Length = 4) AndAlso Not IsNumeric(stemp) Then
            If ModFuncionesCadenas.EsCadenaSoloLetras(stemp) = False OrElse (stemp.StartsWith("P")) Then
                Return True
            End If
        End If
        Return False
    End Function

    Private Function ContienePosiblePiso(stemp As String) As Boolean
        ' Looks inside tokens longer than three characters for P01 to P20, PBJ or ENT, then for
        ' variants where the 0 after P was read as O or D, such as PO4 or PD4.
        If stemp.Length > 3 Then
            If stemp.Contains("P01") OrElse stemp.Contains("P02") OrElse stemp.Contains("P03") OrElse stemp.Contains("P04") OrElse stemp.Contains("P05") OrElse stemp.Contains("P06") OrElse _
                     stemp.Contains("P07") OrElse stemp.Contains("P08") OrElse stemp.Contains("P09") OrElse stemp.Contains("P10") OrElse stemp.Contains("P11") OrElse stemp.Contains("P12") OrElse _
                     stemp.Contains("P13") OrElse stemp.Contains("P14") OrElse stemp.Contains("P15") OrElse stemp.Contains("P16") OrElse stemp.Contains("P17") OrElse stemp.Contains("P18") OrElse _
                     stemp.Contains("P19") OrElse stemp.Contains("P20") OrElse stemp.Contains("PBJ") OrElse stemp.Contains("ENT") Then
                Return True
            ElseIf stemp.Contains("PO1") OrElse stemp.Contains("PO2") OrElse stemp.Contains("PO3") OrElse stemp.Contains("PO4") OrElse stemp.Contains("PO5") OrElse stemp.Contains("PO6") OrElse _
                    stemp.Contains("PO7") OrElse stemp.Contains("PO8") OrElse stemp.Contains("PO9") OrElse stemp.Contains("P1O") OrElse stemp.Contains("EN1") OrElse stemp.Contains("PDJ") Then
                Return True
            ElseIf stemp.Contains("PD1") OrElse stemp.Contains("PD2") OrElse stemp.Contains("PD3") OrElse stemp.Contains("PD4") OrElse stemp.Contains("PD5") OrElse stemp.Contains("PD6") OrElse _
                   stemp.Contains("PD7") OrElse stemp.Contains("PD8") OrElse stemp.Contains("PD9") OrElse stemp.Contains("P1O") OrElse stemp.Contains("EN1") OrElse stemp.Contains("PDJ") Then
                Return True
            End If

        End If
        Return False
    End Function
    Private Function SepararConEspaciosNombreResto(stemp) As String
        ' Runs steps 2 to 4 of SepararConEspacios on one glued token, keeping the name local and
        ' writing NumeroVia and RestoNoCodificado into the fields. MAYOR12P02 returns MAYOR with
        ' number 12 and tail P02; a token that yields no name letters is returned whole.
        Dim i As Integer = 0
        Dim c As Char
        Dim iPaso As Integer = 2
        Dim sNombreVia As String = ""

        While i <= stemp.Length - 1
            c = stemp.Chars(i)

            Select Case iPaso
                ' Step 1 has no body because scanning starts at step 2.
                Case 1

                Case 2

                    If Char.IsDigit(c) Then
                        If Not String.IsNullOrEmpty(sNombreVia) Then
                            NumeroVia = c
                            iPaso = 3
                        Else
                            sNombreVia = ModFuncionesCadenas.ArreglarPosibleNumero(c)
                        End If
                    Else
                        sNombreVia = Trim(sNombreVia & c)
                    End If

                Case 3

                    If Char.IsLetter(c) Then
                        RestoNoCodificado = c
                        iPaso = 4
                    Else
                        NumeroVia = Trim(NumeroVia & c)
                    End If

                Case 4

                    RestoNoCodificado = Trim(RestoNoCodificado & c)

            End Select
            i += 1
        End While
        If sNombreVia = "" Then sNombreVia = stemp
        SepararConEspaciosNombreResto = sNombreVia
    End Function
#End Region


End Class
