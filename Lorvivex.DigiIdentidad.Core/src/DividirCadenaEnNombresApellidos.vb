''' <summary>
''' Splits a space-separated full name into a given name and up to two surnames.
''' DividirNombresApellidos splits and cleans the words, then picks a resolver by word count. The
''' resolvers classify words through EsNombrePropioApellidoConocido, which looks them up in the name
''' and surname dictionaries and records any corrected spelling in _NombreCorregido and
''' _ApellidoCorregido. Results go only into the private fields snomtemp, sApeUno and sApeDos.
''' AsignarNombresApellidos then copies each non-empty field to its public property. When at least
''' one word remains after cleaning, the first word begins the given name.
''' </summary>
Friend Class DividirCadenaEnNombresApellidos

    Property NombrePropio As String = String.Empty
    Property PrimerApellido As String = String.Empty
    Property SegundoApellido As String = String.Empty


    ''' <summary>
    ''' Filled by EsNombrePropioApellidoConocido when it finds a corrected spelling, and read by the
    ''' resolvers right after that call; a call that finds no correction leaves the previous value
    ''' in place.
    ''' </summary>
    Private _NombreCorregido As String = String.Empty
    Private _ApellidoCorregido As String = String.Empty
    ''' <summary>
    ''' Working values for the given name and the first and second surname; the resolvers fill them
    ''' and AsignarNombresApellidos publishes them.
    ''' </summary>
    Private snomtemp As String = String.Empty
    Private sApeUno As String = String.Empty
    Private sApeDos As String = String.Empty
    ''' <summary>
    ''' A null input throws at Split because the string is dereferenced. The word count after
    ''' cleaning picks the rule: 1 word is all given name, 2 words are given name and first surname,
    ''' and 3, 4 or more go to their resolvers. When cleaning leaves no words, no branch runs.
    ''' </summary>
    Public Sub DividirNombresApellidos(ByVal strcad As String)

        Dim arrnombre As String()
        arrnombre = strcad.Split(New Char() {" "c})
        arrnombre = ModArrayOCR.LimpiarLineasNulasArray(arrnombre)
        Dim inumpalabras As Integer
        inumpalabras = arrnombre.Length
        If inumpalabras = 1 Then
            ' Keeps strcad itself rather than the cleaned word; its leading or trailing spaces are
            ' removed by the Trim in AsignarNombresApellidos.
            snomtemp = strcad
        ElseIf inumpalabras = 2 Then
            snomtemp = arrnombre(0).Trim()
            sApeUno = arrnombre(1).Trim()
        ElseIf inumpalabras = 3 Then
            ResolverCadena_3(arrnombre)
        ElseIf inumpalabras = 4 Then
            ResolverCadena_4(arrnombre)
        ElseIf inumpalabras > 4 Then
            ResolverCadena_Mayor4(arrnombre)
        End If
        ' Must run last, because it moves the working fields into the public properties.
        AsignarNombresApellidos()
    End Sub

    ''' <summary>
    ''' Classifies one word. The article test comes first, so an article is never looked up in the
    ''' dictionaries. An exact hit in the names dictionary gives EsNombre, or EsApellidoYNombre if
    ''' the surnames dictionary also has it. Otherwise a correction from the names dictionary gives
    ''' EsNombreCorregido and is stored in _NombreCorregido. If that corrected form is also a
    ''' surname, the result is EsApellidoYNombreCorregido and the same form also goes to
    ''' _ApellidoCorregido. Without a correction the result is NoEsApellidoNiNombre.
    ''' </summary>
    Private Function EsNombrePropioApellidoConocido(ByVal strcad As String) As ResDividirNombre
        Dim Resultado = ResDividirNombre.NoEsApellidoNiNombre

        If ModExpresionesRegulares.EsArticulo(strcad) Then
            Return ResDividirNombre.EsArticulo
        End If

        If Diccionarios.NombresPropios.ExisteClave(strcad) Then

            Resultado = ResDividirNombre.EsNombre

            If Diccionarios.Apellidos.ExisteClave(strcad) Then
                Resultado = ResDividirNombre.EsApellidoYNombre
            End If
        Else
            Dim _corr As String

            _corr = Diccionarios.NombresPropios.ObtenerCorreccion(strcad)

            If _corr <> "" Then
                Resultado = ResDividirNombre.EsNombreCorregido
                _NombreCorregido = _corr

                'Se consulta el diccionario de apellidos con el nombre corregido, es decir, con _corr
                If Diccionarios.Apellidos.ExisteClave(_corr) Then
                    Resultado = ResDividirNombre.EsApellidoYNombreCorregido
                    _ApellidoCorregido = _corr
                End If

            End If

        End If


        Return Resultado

    End Function

    ''' <summary>
    ''' Each public property is overwritten only when its working field is non-empty. Colons and
    ''' semicolons are removed from anywhere in the text before trimming, and the trim also drops
    ''' the trailing spaces that ResolverCadena_Mayor4 leaves.
    ''' </summary>
    Private Sub AsignarNombresApellidos()
        If Not String.IsNullOrEmpty(snomtemp) Then
            Me.NombrePropio = snomtemp.Replace(":", "").Replace(";", "").Trim()
        End If
        If Not String.IsNullOrEmpty(sApeUno) Then
            Me.PrimerApellido = sApeUno.Replace(":", "").Replace(";", "").Trim()
        End If
        If Not String.IsNullOrEmpty(sApeDos) Then
            Me.SegundoApellido = sApeDos.Replace(":", "").Replace(";", "").Trim()
        End If
    End Sub

    ''' <summary>
    ''' The second word joins the given name only if it is just a name; an article joins word 3 as
    ''' the first surname; otherwise words 2 and 3 are the two surnames. Example: W1 W2 W3 with W2
    ''' only a name gives given name W1 W2 and first surname W3.
    ''' </summary>
    Private Sub ResolverCadena_3(ByVal arrpalabras As String())
        Dim _tmp As String = String.Empty
        Dim existe_1 As ResDividirNombre = ResDividirNombre.NoEsApellidoNiNombre
        snomtemp = arrpalabras(0).Trim()
        _tmp = arrpalabras(1).Trim()
        existe_1 = EsNombrePropioApellidoConocido(_tmp)
        Select Case existe_1
            Case ResDividirNombre.EsArticulo
                sApeUno = _tmp & " " & arrpalabras(2).Trim()
            ' A word found in both dictionaries is treated as a surname here, while
            ' ResolverCadena_4 puts the same word into the given name.
            Case ResDividirNombre.NoEsApellidoNiNombre, ResDividirNombre.EsApellido, ResDividirNombre.EsApellidoYNombre
                sApeUno = _tmp
                _tmp = arrpalabras(2).Trim()
                sApeDos = _tmp
            ' Uses the corrected spelling held in _ApellidoCorregido for the first surname instead
            ' of the word as read.
            Case ResDividirNombre.EsApellidoCorregido, ResDividirNombre.EsApellidoYNombreCorregido
                sApeUno = _ApellidoCorregido
                _tmp = arrpalabras(2).Trim()
                sApeDos = _tmp
            Case ResDividirNombre.EsNombre
                snomtemp = snomtemp & " " & _tmp
                _tmp = arrpalabras(2).Trim()
                sApeUno = _tmp
            Case ResDividirNombre.EsNombreCorregido
                snomtemp = snomtemp & " " & _NombreCorregido
                _tmp = arrpalabras(2).Trim()
                sApeUno = _tmp
        End Select
    End Sub
    ''' <summary>
    ''' Word 1 is the given name. If word 2 is an article, words 2 and 3 form the first surname and
    ''' word 4 is the second. If word 2 is unknown, a name, or both name and surname (corrected or
    ''' not), it joins the given name and words 3 and 4 are the surnames. Example: W1 W2 W3 W4 with
    ''' W2 unknown gives given name W1 W2 and surnames W3 and W4.
    ''' </summary>
    Private Sub ResolverCadena_4(ByVal arrpalabras As String())
        Dim _tmp As String = String.Empty
        Dim existe_1 As ResDividirNombre = ResDividirNombre.NoEsApellidoNiNombre
        snomtemp = arrpalabras(0).Trim()
        _tmp = arrpalabras(1).Trim()
        existe_1 = EsNombrePropioApellidoConocido(_tmp)
        Select Case existe_1
            Case ResDividirNombre.EsArticulo
                sApeUno = _tmp & " " & arrpalabras(2).Trim()
                sApeDos = arrpalabras(3).Trim()
            Case ResDividirNombre.NoEsApellidoNiNombre
                snomtemp = snomtemp & " " & _tmp
                sApeUno = arrpalabras(2).Trim()
                sApeDos = arrpalabras(3).Trim()
            Case ResDividirNombre.EsApellidoYNombre
                snomtemp = snomtemp & " " & _tmp
                sApeUno = arrpalabras(2).Trim()
                sApeDos = arrpalabras(3).Trim()
            Case ResDividirNombre.EsApellidoYNombreCorregido
                snomtemp = snomtemp & " " & _NombreCorregido
                sApeUno = arrpalabras(2).Trim()
                sApeDos = arrpalabras(3).Trim()
            Case ResDividirNombre.EsNombre
                snomtemp = snomtemp & " " & _tmp
                sApeUno = arrpalabras(2).Trim()
                sApeDos = arrpalabras(3).Trim()
            Case ResDividirNombre.EsNombreCorregido
                snomtemp = snomtemp & " " & _NombreCorregido
                sApeUno = arrpalabras(2).Trim()
                sApeDos = arrpalabras(3).Trim()
            Case ResDividirNombre.EsApellido
                ' When word 2 is a surname, an article in word 3 goes with word 4 to form the
                ' second surname; otherwise words 2 and 3 together form the first surname.
                If EsNombrePropioApellidoConocido(arrpalabras(2).Trim()) = ResDividirNombre.EsArticulo Then
                    sApeUno = _tmp
                    sApeDos = arrpalabras(2).Trim() & " " & arrpalabras(3).Trim()
                Else
                    sApeUno = _tmp & " " & arrpalabras(2).Trim()
                    sApeDos = arrpalabras(3).Trim()
                End If
            Case ResDividirNombre.EsApellidoCorregido
                sApeUno = _ApellidoCorregido & " " & arrpalabras(2).Trim()
                sApeDos = arrpalabras(3).Trim()
        End Select
    End Sub
    ''' <summary>
    ''' Walks words 2 to the last, using res_existe as a state: 1 adds words to the given name, 2
    ''' builds the first surname, and 3 (Case Else) builds the second surname. States only move
    ''' forward. Example with five unknown words W1 to W5 (upper bound 4): at j=2 the end-of-state-1
    ''' check sees j+2 = 4 and moves to state 2, so W4 becomes the first surname. The look-ahead
    ''' then moves to state 3 and W5 is the second surname, which leaves the given name W1 W2 W3.
    ''' </summary>
    Private Sub ResolverCadena_Mayor4(ByVal arrpalabras As String())
        Dim _tmp As String = String.Empty
        Dim existe_1 As ResDividirNombre = ResDividirNombre.NoEsApellidoNiNombre
        Dim existe_2 As ResDividirNombre = ResDividirNombre.NoEsApellidoNiNombre
        Dim res_existe As Integer = 1
        Dim j As Integer = 0
        snomtemp = arrpalabras(0).Trim()
        j = 1
        Do While j <= arrpalabras.GetUpperBound(0)
            _tmp = arrpalabras(j).Trim()
            Select Case res_existe
                Case 1
                    'Se comprueba si es nombre o apellido
                    _tmp = arrpalabras(j).Trim()
                    existe_1 = EsNombrePropioApellidoConocido(_tmp)
                    Select Case existe_1
                        Case ResDividirNombre.EsArticulo
                            ' When the word after the article counts as a surname, the two are
                            ' taken together as the first surname and j is advanced past that
                            ' word; if only one word then remains, it goes straight to the second
                            ' surname.
                            existe_2 = EsNombrePropioApellidoConocido(arrpalabras(j + 1).Trim())
                            If existe_2 = ResDividirNombre.EsApellido OrElse existe_2 = ResDividirNombre.EsApellidoCorregido Then
                                sApeUno = _tmp & arrpalabras(j + 1).Trim()
                                res_existe = 2
                                j += 1
                                If j + 1 = arrpalabras.GetUpperBound(0) Then
                                    res_existe = 3
                                End If
                            Else
                                snomtemp = snomtemp & " " & _tmp
                            End If
                        Case ResDividirNombre.NoEsApellidoNiNombre
                            ' An unknown word followed by an article and one last word becomes the
                            ' first surname, and the article and the last word become the second
                            ' surname.
                            If j + 2 = arrpalabras.GetUpperBound(0) AndAlso ModExpresionesRegulares.EsArticulo(arrpalabras(j + 1).Trim()) Then
                                res_existe = 3
                                sApeUno = _tmp
                            Else
                                snomtemp = snomtemp & " " & _tmp
                            End If
                        Case ResDividirNombre.EsApellidoYNombre
                            ' A word that is both name and surname is taken as the first surname
                            ' only when exactly two words follow it; those two then form the
                            ' second surname.
                            If j + 2 = arrpalabras.GetUpperBound(0) Then
                                res_existe = 3
                                sApeUno = _tmp
                            Else
                                snomtemp = snomtemp & " " & _tmp
                            End If
                        Case ResDividirNombre.EsApellidoYNombreCorregido
                            snomtemp = snomtemp & " " & _NombreCorregido
                        Case ResDividirNombre.EsNombre
                            snomtemp = snomtemp & " " & _tmp
                        Case ResDividirNombre.EsNombreCorregido
                            snomtemp = snomtemp & " " & _NombreCorregido
                        Case ResDividirNombre.EsApellido

                            sApeUno = _tmp
                            res_existe = 2
                        Case ResDividirNombre.EsApellidoCorregido
                            sApeUno = _ApellidoCorregido
                            res_existe = 2
                    End Select
                    ' Forces the last two words out of the given name: once only two words remain
                    ' after this one and no surname has started, state 2 begins.
                    If j + 2 = arrpalabras.GetUpperBound(0) AndAlso res_existe = 1 Then
                        res_existe = 2
                    End If
                Case 2
                    If j + 1 <= arrpalabras.GetUpperBound(0) Then
                        existe_2 = EsNombrePropioApellidoConocido(arrpalabras(j + 1).Trim())
                        ' If the next word is an article and this one is not, this word becomes
                        ' the second surname, state 3 starts and j passes over that article.
                        If existe_2 = ResDividirNombre.EsArticulo AndAlso Not ModExpresionesRegulares.EsArticulo(_tmp) Then
                            sApeDos = _tmp
                            res_existe = 3
                            j += 1
                        Else
                            ' Words are appended with a trailing space, which
                            ' AsignarNombresApellidos trims.
                            sApeUno = sApeUno & _tmp & " "
                        End If
                    Else
                        sApeUno = sApeUno & _tmp & " "
                    End If
                    ' When only the last word remains and the first surname so far is not just an
                    ' article, state 3 makes that last word the second surname.
                    If j + 1 = arrpalabras.GetUpperBound(0) AndAlso Not ModExpresionesRegulares.EsArticulo(sApeUno.Trim()) Then
                        res_existe = 3
                    End If
                Case Else
                    ' Every word from here on is appended to the second surname.
                    sApeDos = sApeDos & _tmp & " "
            End Select
            j += 1
        Loop
    End Sub

    ''' <summary>
    ''' Result of classifying one word. The corrected values mean that the caller takes the spelling
    ''' stored in _NombreCorregido or _ApellidoCorregido instead of the word as read.
    ''' </summary>
    Private Enum ResDividirNombre
        NoEsApellidoNiNombre = 0
        EsNombre = 1
        EsApellido = 2
        EsApellidoYNombre = 3
        EsNombreCorregido = 4
        EsApellidoCorregido = 5
        EsApellidoYNombreCorregido = 6
        EsArticulo = 7
    End Enum


End Class
