''' <summary>
''' Picks the given name from the bis and OCRB readings and writes the result, its confidence
''' and the runner-up into _DNI fields.
''' </summary>
Friend Class NombresPropios_TomaDecisiones
    Dim NombreUno As String = ""
    Dim NombreDos As String = ""
    Dim NombreUnoSinH As String = ""
    Dim NombreUnoConÑ As String = ""
    Dim NombreUnoConfianza As Integer = 0
    ''' <summary>
    ''' Parallel arrays filled by Confianza_CorregirNombreCompuesto, one entry per non-empty
    ''' word, starting at index 0. Articles are included with confidence 100.
    ''' </summary>
    Dim NombreCompuestoDividido() As String
    Dim NombreCompuestoDivididoConfianza() As Integer
    Dim NombreBisCompuestoDividido() As String
    Dim NombreBisCompuestoDivididoConfianza() As Integer
    ''' <summary>
    ''' Compound scoring only ever sets these flags to 1, so callers reset them to 0 before each
    ''' scoring.
    ''' </summary>
    Dim NombreUnoConfianzaConArticulo As Integer = 0
    Dim NombreUnoConfianzaConArticuloBis As Integer = 0

    Private Property _DNI As obmezaDocumentoIdentidad

    ''' <summary>
    ''' Converted implicitly from Object, so any argument that is not a
    ''' obmezaDocumentoIdentidad throws InvalidCastException here.
    ''' </summary>
    Public Sub New(DNI As Object)
        _DNI = DNI
    End Sub

    Public Sub DecidirEntreDosNombresPropios()
        ' Miramos primer lo que tenemos en el campo bis para ver que opciones tenemos.
        ' Si lo que tenmos en el campo bis es un nombre simple y está bien escrito no estamos nada hay nada más que preocupar.
        ' Si lo que tenemos en el campo bis es un nombre simple, pero está mal escrito, por ejemplo MARIE El problema es que en este caso Marie puede ser correcto e incorrecto unas veces será un nombre propio de mujer ortográficamente correcto, en otras ocasiones podría ser un nombre persona mal escrito (Maria). Entonces Marie puede ser correcto o incorrecto (esta situación es un problema para resolver).
        ' En el caso de nombre compuesto equivale a haber encontrado la firma de dos personas.
        ' Si lo que tenemos en el campo bis es un nombre compuesto, puede ser un nombre compuesto (y en estos casos nuestro orden de prioridad, es que nos quedemos con el bis de momento) o bien pueden ser dos nombres simple diferentes.
        ' Para ver si son dos nombre simples y no uno compuesto que han salido mal, buscamos nombre de mujer que empiecen por Ma exactamente y que su longitud sea 4 (Mari, Mara, Mayo, Marta, Marga,  Manuela... son prioritarios) otro camino es buscar un nombre simple dentro (con al menos la mitad de digitos) que se repita dos veces (Mari Luisa, Maria Maria, Lizma Mohamed, Mari Mar, Eva Maria, ...)
        ' Empezamos con las prioridad nombre bis caraB nombre OCRB
        NombreUnoConfianzaConArticulo = 0
        ' The bis reading is scored first. Its article flag and confidence are saved because
        ' scoring the OCRB reading below reuses the same fields.
        NombreUnoConfianzaConArticuloBis = 0
        _DNI.NombrePropioBis = _DNI.NombrePropioBis.Trim()
        NombreUno = _DNI.NombrePropioBis
        Asignar_Confianza_Un_NombrePropio()
        NombreUnoConfianzaConArticuloBis = NombreUnoConfianzaConArticulo
        Dim nombrebisconfianzaunico As Integer = NombreUnoConfianza
        If NombreUnoConfianza = 100 Then
            _DNI.NombrePropioBis = NombreUno
        Else
            ' When bis is not fully matched, its word split is moved aside and the working
            ' arrays are cleared, so the OCRB scoring below starts from empty arrays.
            If Not IsNothing(NombreCompuestoDividido) Then
                NombreBisCompuestoDividido = NombreCompuestoDividido
                NombreBisCompuestoDivididoConfianza = NombreCompuestoDivididoConfianza
                NombreCompuestoDividido = Nothing
                NombreCompuestoDivididoConfianza = Nothing
            End If
            nombrebisconfianzaunico = NombreUnoConfianza
            _DNI.NombrePropioBis = NombreUno
        End If
        ' NombrePropioBis now holds the corrected bis text, which every comparison below uses.
        _DNI.NombrePropioCaraOCRB = _DNI.NombrePropioCaraOCRB.Trim()
        NombreUno = _DNI.NombrePropioCaraOCRB
        NombreUnoConfianzaConArticulo = 0
        Asignar_Confianza_Un_NombrePropio()
        If NombreUnoConfianza = 100 Then
            If nombrebisconfianzaunico = 100 Then
                ' Both readings fully matched. OCRB wins when it contains the bis text, when
                ' it is longer, or when only bis had an article and the MRZ name is complete.
                ' The readings then swap, so NombrePropioBis holds the winner.
                If NombreUno.Contains(_DNI.NombrePropioBis) OrElse (NombreUnoConfianzaConArticuloBis = 1 AndAlso NombreUnoConfianzaConArticulo = 0 AndAlso _DNI.EstaNombreCompletoMRZ) OrElse _DNI.NombrePropioCaraOCRB.Length > _DNI.NombrePropioBis.Length Then
                    _DNI.NombrePropio = NombreUno
                    _DNI.NombrePropioConfianza = 100
                    _DNI.NombrePropioCaraOCRB = _DNI.NombrePropioBis
                    _DNI.NombrePropioBis = NombreUno
                Else
                    _DNI.NombrePropio = _DNI.NombrePropioBis
                    _DNI.NombrePropioConfianza = 100
                End If

            ElseIf Not IsNothing(NombreBisCompuestoDividido) AndAlso
                   NombreBisCompuestoDividido.Length > 1 AndAlso
                   IsNothing(NombreCompuestoDividido) AndAlso
                   nombrebisconfianzaunico >= 50 AndAlso
                   _DNI.NombrePropioBis.Length > _DNI.NombrePropioCaraOCRB.Length Then  ' en la B hay más de un nombre simple está dividido en las letras dentro de la palabra ( no hay que mirar el "espacio")
                ' OCRB matched as one word, while bis split into several words with confidence
                ' at least 50 and longer text. The OCRB name is extended with bis words from
                ' index 1 that score over 75 and differ from it. Example: OCRB MARIA 100, bis
                ' MARIA/LUISA with LUISA at 90, gives "MARIA LUISA" and (100+90)/2 = 95.
                _DNI.NombrePropio = NombreUno
                _DNI.NombrePropioConfianza = NombreUnoConfianza
                ' When the readings differ only by spaces, the OCRB name and its confidence
                ' stand unchanged.
                If _DNI.NombrePropioBis.Replace(" ", "") <> _DNI.NombrePropioCaraOCRB.Replace(" ", "") Then
                    For i As Integer = 1 To NombreBisCompuestoDividido.GetUpperBound(0)
                        If NombreBisCompuestoDivididoConfianza(i) > 75 AndAlso
                        NombreBisCompuestoDividido(i) <> NombreUno Then
                            _DNI.NombrePropio += " " & NombreBisCompuestoDividido(i)
                            _DNI.NombrePropioConfianza += NombreBisCompuestoDivididoConfianza(i)
                        End If
                    Next
                    _DNI.NombrePropioConfianza = _DNI.NombrePropioConfianza / (NombreBisCompuestoDividido.Length)
                End If
                _DNI.NombrePropioCaraOCRB = _DNI.NombrePropioBis
                _DNI.NombrePropioBis = _DNI.NombrePropio
            Else
                ' Otherwise the fully matched OCRB reading wins and the two readings swap.
                _DNI.NombrePropio = NombreUno
                _DNI.NombrePropioConfianza = NombreUnoConfianza
                _DNI.NombrePropioCaraOCRB = _DNI.NombrePropioBis
                _DNI.NombrePropioBis = NombreUno

            End If

        Else
            ' Only bis fully matched, so it wins and the reading fields stay as they are.
            If nombrebisconfianzaunico = 100 Then
                _DNI.NombrePropio = _DNI.NombrePropioBis
                _DNI.NombrePropioConfianza = 100

            Else
                ' Si ninguno de las dos opciones al leer el nombre individualmente da un nombre completo válido buscamos compuestos, por ejemplo JuanJose, AmaiaTerese, MariLuz etc.
                _DNI.NombrePropioCaraOCRB = NombreUno
                ' Both readings are compound. Identical text scores 100. Otherwise a reading
                ' wins when it contains the other or the other scored 0; failing that, the two
                ' are merged word by word.
                If _DNI.NombrePropioBis.Contains(" ") AndAlso _DNI.NombrePropioCaraOCRB.Contains(" ") Then
                    If _DNI.NombrePropioBis = _DNI.NombrePropioCaraOCRB Then
                        _DNI.NombrePropio = _DNI.NombrePropioBis
                        _DNI.NombrePropioConfianza = 100
                    ElseIf _DNI.NombrePropioBis.Contains(_DNI.NombrePropioCaraOCRB) OrElse NombreUnoConfianza = 0 Then
                        _DNI.NombrePropio = _DNI.NombrePropioBis
                        _DNI.NombrePropioConfianza = nombrebisconfianzaunico
                    ElseIf _DNI.NombrePropioCaraOCRB.Contains(_DNI.NombrePropioBis) OrElse
                        nombrebisconfianzaunico = 0 Then
                        _DNI.NombrePropio = _DNI.NombrePropioCaraOCRB
                        _DNI.NombrePropioConfianza = NombreUnoConfianza
                        _DNI.NombrePropioBis = _DNI.NombrePropio
                    Else
                        ' Both splits are populated here. The bis split was moved aside above,
                        ' and the compound OCRB scoring just refilled the working arrays.
                        CombinarNombresCompuestos()
                        _DNI.NombrePropio = NombreUno
                        _DNI.NombrePropioConfianza = NombreUnoConfianza
                        _DNI.NombrePropioBis = _DNI.NombrePropio
                    End If

                ElseIf _DNI.NombrePropioBis.Contains(" ") Then
                    ' Only bis is compound. If bis without spaces equals or is contained in
                    ' OCRB, the OCRB reading, written together, wins.
                    Dim NombreBisSinEspacio As String = _DNI.NombrePropioBis.Replace(" ", "")
                    If NombreBisSinEspacio = _DNI.NombrePropioCaraOCRB OrElse _DNI.NombrePropioCaraOCRB.Contains(NombreBisSinEspacio) Then
                        _DNI.NombrePropio = _DNI.NombrePropioCaraOCRB
                        _DNI.NombrePropioConfianza = NombreUnoConfianza
                        _DNI.NombrePropioBis = _DNI.NombrePropio
                    ElseIf nombrebisconfianzaunico > 0 OrElse NombreUnoConfianza = 0 OrElse _DNI.NombrePropioBis.Contains(_DNI.NombrePropioCaraOCRB) Then
                        _DNI.NombrePropio = _DNI.NombrePropioBis
                        _DNI.NombrePropioConfianza = nombrebisconfianzaunico
                    Else
                        _DNI.NombrePropio = _DNI.NombrePropioCaraOCRB
                        _DNI.NombrePropioConfianza = NombreUnoConfianza
                        _DNI.NombrePropioCaraOCRB = _DNI.NombrePropioBis
                    End If
                ElseIf _DNI.NombrePropioCaraOCRB.Contains(" ") Then
                    ' Only OCRB is compound. If its unspaced text equals bis, bis wins with
                    ' its own confidence.
                    If _DNI.NombrePropioCaraOCRB.Replace(" ", "") = _DNI.NombrePropioBis Then
                        _DNI.NombrePropio = _DNI.NombrePropioBis
                        _DNI.NombrePropioConfianza = nombrebisconfianzaunico
                    ElseIf NombreUnoConfianza > 0 OrElse nombrebisconfianzaunico = 0 OrElse _DNI.NombrePropioCaraOCRB.Contains(_DNI.NombrePropioBis) Then
                        _DNI.NombrePropio = _DNI.NombrePropioCaraOCRB
                        _DNI.NombrePropioConfianza = NombreUnoConfianza
                        _DNI.NombrePropioBis = _DNI.NombrePropio
                    Else
                        _DNI.NombrePropio = _DNI.NombrePropioBis
                        _DNI.NombrePropioConfianza = nombrebisconfianzaunico
                        _DNI.NombrePropioBis = _DNI.NombrePropioCaraOCRB
                    End If
                Else

                    ' Both readings are simple. Equal readings get a fixed 90; otherwise the
                    ' higher confidence wins. On a tie with positive scores the longer bis
                    ' wins; at zero the shorter bis wins. The loser stays in NombrePropioBis
                    ' only when it scored above 0.
                    If _DNI.NombrePropioBis = _DNI.NombrePropioCaraOCRB Then
                        _DNI.NombrePropio = _DNI.NombrePropioBis
                        _DNI.NombrePropioConfianza = 90
                    ElseIf NombreUnoConfianza > nombrebisconfianzaunico Then
                        _DNI.NombrePropio = _DNI.NombrePropioCaraOCRB
                        _DNI.NombrePropioConfianza = NombreUnoConfianza
                        If nombrebisconfianzaunico = 0 Then
                            _DNI.NombrePropioBis = _DNI.NombrePropio
                        End If
                    ElseIf NombreUnoConfianza < nombrebisconfianzaunico Then
                        _DNI.NombrePropio = _DNI.NombrePropioBis
                        _DNI.NombrePropioConfianza = nombrebisconfianzaunico
                        If NombreUnoConfianza > 0 Then
                            _DNI.NombrePropioBis = _DNI.NombrePropioCaraOCRB
                        End If
                    ElseIf nombrebisconfianzaunico > 0 Then
                        If _DNI.NombrePropioBis.Length > _DNI.NombrePropioCaraOCRB.Length Then
                            _DNI.NombrePropio = _DNI.NombrePropioBis
                            _DNI.NombrePropioConfianza = nombrebisconfianzaunico
                            _DNI.NombrePropioBis = _DNI.NombrePropioCaraOCRB
                        Else
                            _DNI.NombrePropio = _DNI.NombrePropioCaraOCRB
                            _DNI.NombrePropioConfianza = NombreUnoConfianza
                        End If
                    Else
                        If _DNI.NombrePropioBis.Length < _DNI.NombrePropioCaraOCRB.Length Then
                            _DNI.NombrePropio = _DNI.NombrePropioBis
                            _DNI.NombrePropioConfianza = nombrebisconfianzaunico
                            _DNI.NombrePropioBis = _DNI.NombrePropioCaraOCRB
                        Else
                            _DNI.NombrePropio = _DNI.NombrePropioCaraOCRB
                            _DNI.NombrePropioConfianza = NombreUnoConfianza
                        End If
                    End If

                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' These fallbacks score a single reading on its own and write it into both NombrePropio
    ''' and NombrePropioBis.
    ''' </summary>
    Public Sub AsignarConfianza_NombrePropioBis()
        'Aunque falle otra cosa miramos que el nombre propio Cara B sea válido 
        'lo pasamos a otras variables vacias y asígnamos  confianza
        NombreUno = _DNI.NombrePropioBis.Trim()
        Asignar_Confianza_Un_NombrePropio()
        _DNI.NombrePropio = NombreUno
        _DNI.NombrePropioConfianza = NombreUnoConfianza
        _DNI.NombrePropioBis = NombreUno
    End Sub

    Public Sub AsignarConfianza_NombrePropioOCRB()
        'No hay nombre bis válido 
        'Aunque falle otra cosa miramos que el nombre propio Cara MRZ  OCRB sea válido 
        'lo pasamos a otras variables vacias y asígnamos  confianza
        NombreUno = _DNI.NombrePropioCaraOCRB.Trim()
        Asignar_Confianza_Un_NombrePropio()
        _DNI.NombrePropio = NombreUno
        _DNI.NombrePropioConfianza = NombreUnoConfianza
        _DNI.NombrePropioBis = NombreUno
    End Sub

    ''' <summary>
    ''' NombreUno must be non-empty, because Substring(1, 1) throws ArgumentOutOfRangeException
    ''' on "". A one-letter name scores 0 and is left as is.
    ''' </summary>
    Public Sub Asignar_Confianza_Un_NombrePropio()
        If NombreUno.Length = 1 Then
            NombreUnoConfianza = 0
            Return
        End If
        ' A lone initial followed by a space is joined to the rest: "M CARMEN" becomes
        ' "MCARMEN".
        If NombreUno.Substring(1, 1) = " " Then
            NombreUno = NombreUno.Substring(0, 1) & NombreUno.Substring(2, NombreUno.Length - 2).Trim()
        End If

        If NombreUno.Contains(" ") Then ' se trata de un nombre compuesto
            NombreUnoConfianza = Confianza_CorregirNombreCompuesto(NombreUno)
            ' A score of 0 triggers one retry after ArreglarPosibleLetras. The repaired text
            ' is kept even when the retry still scores 0.
            If NombreUnoConfianza = 0 Then
                NombreDos = ArreglarPosibleLetras(NombreUno)
                If NombreDos <> NombreUno Then
                    NombreUno = NombreDos
                End If
                NombreUnoConfianza = Confianza_CorregirNombreCompuesto(NombreUno)
            End If

        Else    ' se trata de un nombre simple
            NombreUnoConfianza = Confianza_CorregirNombreSimple(NombreUno)
            If NombreUnoConfianza = 0 Then
                NombreDos = ArreglarPosibleLetras(NombreUno)
                If NombreDos <> NombreUno Then
                    NombreUno = NombreDos
                End If
                NombreUnoConfianza = Confianza_CorregirNombreSimple(NombreUno)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns only 100, 25 or 0. On 100, stemp (ByRef) is replaced with the matched dictionary
    ''' form. Exact keys are tried first: the H variant, Ñ to N and syllables for Q. Then
    ''' ObtenerCorreccion is tried on the original and on each variant. 25 means no match but
    ''' only letters valid in names.
    ''' </summary>
    Public Function Confianza_CorregirNombreSimple(ByRef stemp As String) As Integer
        ' Dado un nombre de una palabra buscamos obtener la máxima confianza posible
        ' Si tenemos la palabra exacta la devolvemos OK con una confianza de 100
        ' Si no la tenemos, buscamos que palabras son las más parecidas (igual pero cambiando una h por una j, o cambiando un ll por y o .... ) 
        ' Si encontramos una palabra que se parece mucho a nuestra palabra devolveremos el resultado cambiando nuestra entrada por la opción más parecida y encontrada en el diccionario, pero si la diferencia no es muy alta devolveremos una confianza (que ira en función de la diferencia de igualdad de palabras)
        Dim confianza As Integer = 0
        Dim stempSinH As String = ""
        Dim stempConÑ As String = ""
        Dim stempRuedaSilabas_y_H_Incluidas As String = ""
        Dim stempRuedaSilabas_y_N_Incluidas As String = ""
        Dim salida As String = ""
        If NombresPropios.ExisteClave(stemp) Then
            Return 100
        End If
        If stemp.IndexOf("H") >= 0 Then
            stempSinH = Cambiar_H_por_M(stemp)
            If NombresPropios.ExisteClave(stempSinH) Then
                stemp = stempSinH
                Return 100
            End If
        End If
        If stemp.IndexOf("Ñ") >= 0 Then
            stempConÑ = stemp.Replace("Ñ", "N")
            If NombresPropios.ExisteClave(stempConÑ) Then
                stemp = stempConÑ
                Return 100
            End If
        End If
        If stemp.IndexOf("Q") >= 0 Then
            stempRuedaSilabas_y_H_Incluidas = ArreglarSilabas(stemp)
            If NombresPropios.ExisteClave(stempRuedaSilabas_y_H_Incluidas) Then
                stemp = stempRuedaSilabas_y_H_Incluidas
                Return 100
            End If
        End If
        salida = NombresPropios.ObtenerCorreccion(stemp)
        If salida <> "" Then
            stemp = salida
            Return 100
        End If
        ' stempSinH and stempConÑ were built above under the same test, since stemp does not
        ' change before a return.
        If stemp.IndexOf("H") >= 0 Then
            salida = NombresPropios.ObtenerCorreccion(stempSinH)
            If salida <> "" Then
                stemp = salida
                Return 100
            End If
        End If
        If stemp.IndexOf("Ñ") >= 0 Then
            salida = NombresPropios.ObtenerCorreccion(stempConÑ)
            If salida <> "" Then
                stemp = salida
                Return 100
            End If
        End If
        ' N to Ñ is tried only after every lookup that keeps N has failed.
        If stemp.IndexOf("N") >= 0 Then
            stempRuedaSilabas_y_N_Incluidas = stemp.Replace("N", "Ñ")
            If NombresPropios.ExisteClave(stempRuedaSilabas_y_N_Incluidas) Then
                stemp = stempRuedaSilabas_y_N_Incluidas
                Return 100
            End If
            salida = NombresPropios.ObtenerCorreccion(stempRuedaSilabas_y_N_Incluidas)
            If salida <> "" Then
                stemp = salida
                Return 100
            End If
        End If
        If stemp.IndexOf("Q") >= 0 Then
            salida = NombresPropios.ObtenerCorreccion(stempRuedaSilabas_y_H_Incluidas)
            If salida <> "" Then
                stemp = salida
                Return 100
            End If

        End If
        If EsCadenaSoloLetrasNombresValidos(stemp) Then confianza = 25
        Return confianza
    End Function

    ''' <summary>
    ''' Articles, and words corrected by CorregirArticulo, stay in the text and arrays but are
    ''' left out of the average, which Int truncates. Example: JUAN 100, DE, DIOS 25 gives
    ''' Int(125/2) = 62. stempNomCompuesto comes back as corrected words joined by single
    ''' spaces.
    ''' </summary>
    Public Function Confianza_CorregirNombreCompuesto(ByRef stempNomCompuesto As String) As Integer
        ' Dada una cadena compuesta que consiste en dos o más palabras simples separadas por un espacio, 
        ' Obtenemos el máximo de confianza posible, dividiendo el total por el número de palabras
        ' Para dividir el total en palabras separadas por espacio usamos split. Y separamos los articulos (solo o pegado a palabras)
        ' por nuestros procesamientos
        ' cada elemento en un array y llamamos a la confianza de nombres simples.
        'por cada palabra vamos cambiando la palabra original por la más parecida que hayamos obtenido
        Dim confianza As Integer = 0
        Dim palabra As String = ""
        Dim ArrayNombresCompuestos() As String = Nothing
        Dim numeronombres As Integer = 0

        Dim numerosimples As Integer = 0
        Dim NombreModificado As String = ""
        Dim confianzaSimple As Integer = 0

        ArrayNombresCompuestos = Split(stempNomCompuesto, " ")
        For i As Integer = 0 To ArrayNombresCompuestos.GetUpperBound(0)
            palabra = ArrayNombresCompuestos(i).Trim()
            If palabra <> "" Then
                If Not EsArticulo(palabra) AndAlso Not EsCorreccionArticulo(palabra) Then
                    confianzaSimple = Confianza_CorregirNombreSimple(palabra)
                    confianza += confianzaSimple
                    NombreModificado &= " " & palabra
                    ' numerosimples indexes every stored word including articles, while
                    ' numeronombres counts only the words that are averaged.
                    ReDim Preserve NombreCompuestoDividido(numerosimples)
                    ReDim Preserve NombreCompuestoDivididoConfianza(numerosimples)
                    NombreCompuestoDividido(numerosimples) = palabra
                    NombreCompuestoDivididoConfianza(numerosimples) = confianzaSimple
                    numerosimples += 1
                    numeronombres += 1
                Else
                    If EsCorreccionArticulo(palabra) Then palabra = CorregirArticulo(palabra)
                    NombreUnoConfianzaConArticulo = 1
                    NombreModificado &= " " & palabra
                    ReDim Preserve NombreCompuestoDividido(numerosimples)
                    ReDim Preserve NombreCompuestoDivididoConfianza(numerosimples)
                    NombreCompuestoDividido(numerosimples) = palabra
                    NombreCompuestoDivididoConfianza(numerosimples) = 100
                    numerosimples += 1
                End If
            End If

        Next
        If numeronombres > 0 Then confianza = Int(confianza / numeronombres)
        stempNomCompuesto = NombreModificado.Trim()
        Return confianza
    End Function

    ''' <summary>
    ''' Requires both NombreCompuestoDividido (OCRB) and NombreBisCompuestoDividido to be set.
    ''' numerosB and numerosC are their upper bounds, one less than their word counts.
    ''' </summary>
    Public Sub CombinarNombresCompuestos()
        ' La idea de este proceso es que dada una confianza del conjunto de nombres compuestos y palabras que la componen por separado, hay que juzgar si es posible optimizar el conjunto (detectando errores).
        ' Para ello comparamos ambos conjuntos y cogemos la versión de cada palabra con más puntuación separada por espacio (el número de palabras más grande). 
        ' Si el segundo conjunto es mayor que el primero también cogemos las palabras sobrantes del segundo conjunto,
        Dim salida As String = ""
        Dim numerosB As Integer = NombreCompuestoDividido.GetUpperBound(0)
        Dim numerosC As Short = NombreBisCompuestoDividido.GetUpperBound(0)
        Dim confianza As Integer = 0
        If numerosC > numerosB Then
            Dim nuevaA(numerosC - 1) As String
            Dim nuevaAConfianza(numerosC - 1) As Integer
            ' When bis has more words and its first word matches the end of the OCRB second
            ' surname, or contains it, that word is dropped and the rest shift down. This
            ' keeps a surname word from being taken as a given name.
            If Not String.IsNullOrEmpty(_DNI.NombreApellidoSegundoOCRB) AndAlso
                (_DNI.NombreApellidoSegundoOCRB.EndsWith(ArreglarPosibleLetras(NombreBisCompuestoDividido(0))) OrElse
                 NombreBisCompuestoDividido(0).Contains(_DNI.NombreApellidoSegundoOCRB)) Then
                For k As Integer = 1 To NombreBisCompuestoDividido.GetUpperBound(0)
                    nuevaA(k - 1) = NombreBisCompuestoDividido(k)
                    nuevaAConfianza(k - 1) = NombreBisCompuestoDivididoConfianza(k)
                Next
                ReDim NombreBisCompuestoDividido(numerosC - 1)
                ReDim NombreBisCompuestoDivididoConfianza(numerosC - 1)
                NombreBisCompuestoDividido = nuevaA
                NombreBisCompuestoDivididoConfianza = nuevaAConfianza
                numerosC -= 1
            End If

        End If
        If numerosC >= numerosB Then
            ' The higher-scoring word at each position wins, and ties go to the longer OCRB
            ' word. Bis words beyond the OCRB length are appended only when they are longer
            ' than 2 characters and not already in the result.
            For i As Integer = 0 To numerosC
                If i <= numerosB Then
                    If NombreCompuestoDivididoConfianza(i) > NombreBisCompuestoDivididoConfianza(i) OrElse
                        (NombreCompuestoDivididoConfianza(i) = NombreBisCompuestoDivididoConfianza(i) AndAlso NombreCompuestoDividido(i).Length >= NombreBisCompuestoDividido(i).Length) Then
                        salida &= " " & NombreCompuestoDividido(i)
                        confianza += NombreCompuestoDivididoConfianza(i)
                    Else
                        If Not salida.EndsWith(NombreBisCompuestoDividido(i)) Then
                            ' El caso H.. se ha modificado de constante
                            If i < numerosB AndAlso NombreBisCompuestoDividido(i).Contains(NombreCompuestoDividido(i + 1)) Then
                                salida &= " " & NombreCompuestoDividido(i)
                                confianza += NombreCompuestoDivididoConfianza(i)
                            Else
                                salida &= " " & NombreBisCompuestoDividido(i)
                                confianza += NombreBisCompuestoDivididoConfianza(i)
                            End If
                        Else
                            salida &= " " & NombreCompuestoDividido(i)
                            confianza += NombreCompuestoDivididoConfianza(i)
                        End If
                    End If
                Else ' En este caso habíamos comprobado lo bis es el nombreCompuesto original, pero aveces el Cara A comete errores comiendose letras  ATANASI1O por ATANAS1O  caso que no se importar que se produce igualdad
                    If Not salida.Contains(NombreBisCompuestoDividido(i)) AndAlso NombreBisCompuestoDividido(i).Length > 2 Then
                        salida &= " " & NombreBisCompuestoDividido(i)
                        confianza += NombreBisCompuestoDivididoConfianza(i)
                    End If

                End If
            Next
            NombreUnoConfianza = Int(confianza / (numerosC + 1))
            NombreUno = salida.Trim()
        Else
            ' OCRB has more words. Ties go to OCRB, and its extra words are always appended.
            For i As Integer = 0 To numerosB
                If i <= numerosC Then
                    If NombreCompuestoDivididoConfianza(i) >= NombreBisCompuestoDivididoConfianza(i) Then
                        salida &= " " & NombreCompuestoDividido(i)
                        confianza += NombreCompuestoDivididoConfianza(i)
                    Else
                        salida &= " " & NombreBisCompuestoDividido(i)
                        confianza += NombreBisCompuestoDivididoConfianza(i)
                    End If
                Else
                    salida &= " " & NombreCompuestoDividido(i)
                    confianza += NombreCompuestoDivididoConfianza(i)
                End If
            Next
            NombreUnoConfianza = Int(confianza / (numerosB + 1))
            NombreUno = salida.Trim()
        End If

    End Sub

End Class
