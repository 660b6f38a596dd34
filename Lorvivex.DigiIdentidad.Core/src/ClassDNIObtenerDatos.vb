Imports Lorvivex.DigiIdentidad.DeteccionTipos

''' <summary>
''' Fills one identity document object from cleaned OCR lines. The front and back are parsed by
''' separate methods into the same object.
''' </summary>
Friend Class ClassDNIObtenerDatos

    'declaro los objetos que voy a utilizar
    Private Property _DNI As obmezaDocumentoIdentidad

    Public Sub New(DNI As Object)
        ' The argument is converted to obmezaDocumentoIdentidad on assignment, and any other
        ' type throws here. All methods write into this one object, and several checks fill only
        ' fields that are still empty, so results depend on what earlier calls left on it.
        _DNI = DNI
    End Sub
#Region "Cara delantera del Dni"

    ''' <summary>
    ''' Obtiene el dato de los campos del DNI de la cara A
    '''          NombrePropio,NombreApellidoPrimero,
    '''          NombreApellidoSegundo,NumeroDocumento,FechaExpedicion,FechaCaducidad
    ''' </summary>
    Public Function ObtenerDatosDniA(arrOCRLimp As String()) As Resultado

        Dim ocrResultado As New Resultado
        Dim strCadAux As String = ""
        Dim strLinea As String = ""
        ' The result code is set to Correcto up front and never changed here. The output is the
        ' set of fields written into the document object.
        ocrResultado.Codigo = EResultado.Correcto
        Dim nNumerodeNombresApellidos As Integer = 0
        Dim bLineaTratada As Boolean = False
        Dim bNumeroFechasCaducidadExpedicion As Boolean = False
        Dim colLineasPendientes As New Collection
        ' An exception ends the parse. Fields already set on the document stay set, and the
        ' returned code is still Correcto.
        Try
            ' The loop variable is moved forward inside the loop when following lines are consumed
            ' as surnames.
            For N As Integer = 0 To arrOCRLimp.GetUpperBound(0)
                strLinea = Trim(arrOCRLimp(N))

                If EsCadenaSoloLetras(strLinea) Then     'la cadena contiene solo letras.
                    ' Up to 3 letters with no vowels is taken as noise, not a name part.
                    If strLinea.Length <= 3 AndAlso EsCadenaSoloLetrasConsonantes(strLinea) Then
                        'Si la linea tiene 3 caracteres o menos y sus vocales sin se puede considerar suciedad, 
                        'la tratamos y no la consideramos nombre o apellido
                        bLineaTratada = True
                    ElseIf strLinea = "IDESP" Or strLinea = "IDESF" OrElse EsCadenaSoloLetrasconSuciedadAlInicio(strLinea, False) = "EXP" Then
                        'lee el codigo de espania o si lee el literal de EXP lo obviamos 
                        bLineaTratada = True
                    Else
                        If nNumerodeNombresApellidos = 0 Or nNumerodeNombresApellidos = 1 Then
                            If nNumerodeNombresApellidos = 0 Then
                                _DNI.NombrePropioBis = strLinea
                                bLineaTratada = True
                            End If

                            If arrOCRLimp.GetUpperBound(0) - N >= 2 - nNumerodeNombresApellidos Then 'comprobamos si hay linea suficiente
                                If EsCadenaSoloLetras(arrOCRLimp(N + 1 - nNumerodeNombresApellidos)) Then 'comprobamos si es solo letras
                                    _DNI.NombreApellidoPrimeroBis = arrOCRLimp(N + 1 - nNumerodeNombresApellidos)
                                    If EsCadenaSoloLetras(arrOCRLimp(N + 2 - nNumerodeNombresApellidos)) Then 'comprobamos si es solo letras(la siguiente)
                                        _DNI.NombreApellidoSegundoBis = arrOCRLimp(N + 2 - nNumerodeNombresApellidos)
                                        ' Moving N inside the For loop skips the lines just
                                        ' consumed; Next continues from the changed value.
                                        N = N + 2 - nNumerodeNombresApellidos
                                        nNumerodeNombresApellidos = 3

                                    Else 'si el Segundo apellido no es sololetras puede estar sucuio al inicio
                                        N = N + 1 - nNumerodeNombresApellidos
                                        nNumerodeNombresApellidos = 2
                                    End If
                                    bLineaTratada = True
                                Else 'pongo Else y por nNumerodeNombresApellidos

                                    ' Si el Primer(En este caso en vez del Segundo) apellido no mapea sololetras puede estar sucuio al inicio
                                    strCadAux = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(N + 1 - nNumerodeNombresApellidos), _
                                                                                      False)
                                    If strCadAux = "" Then

                                    Else
                                        'si mapea se lo asignamos como primer apellido
                                        _DNI.NombreApellidoPrimeroBis = strCadAux
                                        bLineaTratada = True

                                        ' Como vamos si ya tiene el primer y segundo apellido
                                        If EsCadenaSoloLetras(arrOCRLimp(N + 2 - nNumerodeNombresApellidos)) Then 'comprobamos si es solo letras(la siguiente)
                                            _DNI.NombreApellidoSegundoBis = arrOCRLimp(N + 2 - nNumerodeNombresApellidos)
                                            N = N + 2 - nNumerodeNombresApellidos
                                            nNumerodeNombresApellidos = 3
                                        Else 'si el Segundo apellido no es sololetras puede estar sucuio al inicio
                                            strCadAux = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(N + 2 - nNumerodeNombresApellidos), False)
                                            If strCadAux = "" Then
                                                N = N + 1 - nNumerodeNombresApellidos
                                                nNumerodeNombresApellidos = 2
                                            Else
                                                _DNI.NombreApellidoSegundoBis = strCadAux
                                                N = N + 2 - nNumerodeNombresApellidos
                                                nNumerodeNombresApellidos = 3
                                            End If

                                        End If

                                    End If

                                End If

                            End If

                            ' If no surname followed, the current line still counts as the given
                            ' name. A given name of 4 letters or fewer raises the flag that later
                            ' lets a longer letters-only line rotate the name parts.
                            If nNumerodeNombresApellidos = 0 Then
                                If strLinea.Length <= 4 Then
                                    bNumeroFechasCaducidadExpedicion = True
                                End If
                                nNumerodeNombresApellidos = 1
                            End If
                        End If
                    End If

                Else 'la cadena contiene numero, letras, etc

                    ' Lines of 3 characters or fewer that contain non-letters are discarded.
                    If strLinea.Length <= 3 Then
                        bLineaTratada = True
                    End If
                End If


                If bLineaTratada = False Then
                    'si la linea a tratar no ha sido tratada
                    If String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then 'compruebo si aun no ha encontrado el numero de Dni
                        strCadAux = ObtenerNumeroDni(strLinea)
                        If strCadAux <> "" Then

                            ' A line longer than 10 characters holds something after the number;
                            ' the number and its separator are taken to fill the first 10
                            ' characters. Example: "12345678Z JUAN" leaves "JUAN", which goes to
                            ' the next empty name part while fewer than three are set. A leftover
                            ' that isn't letters only is tried as dates, and one of 2 characters
                            ' or fewer is ignored.
                            If strLinea.Length <= 10 Then
                                _DNI.NumerDocumentoCaraA = strCadAux
                            Else
                                _DNI.NumerDocumentoCaraA = strCadAux
                                strCadAux = Trim(strLinea.Substring(10, strLinea.Length - 10))
                                If strCadAux.Length > 2 Then
                                    If EsCadenaSoloLetras(strCadAux) Then
                                        If nNumerodeNombresApellidos = 0 Then
                                            nNumerodeNombresApellidos = 1
                                            _DNI.NombrePropioBis = strCadAux
                                        ElseIf nNumerodeNombresApellidos = 1 Then
                                            nNumerodeNombresApellidos = 2
                                            _DNI.NombreApellidoPrimeroBis = strCadAux
                                        ElseIf nNumerodeNombresApellidos = 2 Then
                                            nNumerodeNombresApellidos = 3
                                            _DNI.NombreApellidoSegundoBis = strCadAux
                                        End If
                                    Else
                                        AsignarFechasDniCaraA(strCadAux)
                                    End If
                                End If
                            End If
                            bLineaTratada = True
                        End If
                    End If


                    If bLineaTratada = False Then
                        ' Dates are searched only while either date is still missing.
                        If String.IsNullOrEmpty(_DNI.FechaCaducidad) Or String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
                            'sino hay fecha caducidad o Fecha expedicion buscamos fechas
                            If AsignarFechasDniCaraA(strLinea) = True Then
                                bLineaTratada = True
                            End If
                        End If
                    End If

                    'Como no es ni el numero de Dni
                    ' ni la fecha ni letras vamos a comprobra si es alguno de los apellidos del Dni.
                    If bLineaTratada = False Then

                        strCadAux = EsCadenaSoloLetrasconSuciedadAlInicio(ArreglarNombresyApellidosCaraA(strLinea), False)

                        'comprobamos si el nombre o apellidos mapean
                        If strCadAux.Length <= 1 Then

                        Else  'si mapea

                            If nNumerodeNombresApellidos = 0 Then
                                'el codigo del nombre solo lo ejecutaremos si todavia no han mapeado ninguno
                                nNumerodeNombresApellidos = 1
                                _DNI.NombrePropioBis = strCadAux
                                bLineaTratada = True
                                'continuamos con el codigo para el nombre
                                If arrOCRLimp.GetUpperBound(0) - N >= 2 Then 'comprobamos si hay linea suficiente

                                    strCadAux = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(N + 1), False)
                                    If strCadAux = "" Then
                                        'no mapea 
                                    Else
                                        'si mapea se lo asignamos como primer apellido

                                        _DNI.NombreApellidoPrimeroBis = strCadAux
                                        bLineaTratada = True

                                        'comprobamos si el segundo Apellido mapea
                                        'SOLO APLICA LA PRIMERA QUE SEA SOLO LETRAS
                                        If EsCadenaSoloLetras(arrOCRLimp(N + 2)) Then 'comprobamos si es solo letras(la siguiente)
                                            _DNI.NombreApellidoSegundoBis = arrOCRLimp(N + 2)
                                            N = N + 2
                                            nNumerodeNombresApellidos = 3

                                        Else 'si el Segundo apellido no mapea comprobamos si tiene suciedad  al inicio
                                            strCadAux = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(N + 2), False)
                                            If strCadAux = "" Then
                                                N = N + 1
                                                nNumerodeNombresApellidos = 2
                                            Else
                                                _DNI.NombreApellidoSegundoBis = strCadAux
                                                N = N + 2
                                                nNumerodeNombresApellidos = 3
                                            End If
                                        End If

                                    End If

                                End If

                            ElseIf nNumerodeNombresApellidos = 1 Then
                                'si mapea se lo asignamos como primer apellido
                                nNumerodeNombresApellidos = 2
                                _DNI.NombreApellidoPrimeroBis = strCadAux
                                bLineaTratada = True

                            ElseIf nNumerodeNombresApellidos = 2 Then
                                'si mapea como Segundo Apellido
                                nNumerodeNombresApellidos = 3
                                _DNI.NombreApellidoSegundoBis = strCadAux
                                bLineaTratada = True
                            Else 'Sino habia encontrado la marca(G) de los nombres al final
                                ' All three parts are already set. With the short-given-name flag
                                ' raised, a line of more than 3 letters that isn't all consonants
                                ' drops the given name: the first surname becomes the given name,
                                ' the second becomes the first, and this line becomes the second
                                ' surname.
                                If bNumeroFechasCaducidadExpedicion = True AndAlso strCadAux.Length > 3 _
                                     AndAlso EsCadenaSoloLetrasConsonantes(strCadAux) = False Then
                                    'sino ha encontrado el nombre(marca G) y este texto leido 4 letras solo podria ser el nombre
                                    'movemos todos los demas y este se le asignamos al nombre propio
                                    _DNI.NombrePropioBis = _DNI.NombreApellidoPrimeroBis
                                    _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoSegundoBis
                                    _DNI.NombreApellidoSegundoBis = strCadAux

                                    bLineaTratada = True
                                End If

                            End If
                        End If

                        ' Unresolved lines are kept for the second pass only if they have more
                        ' than 2 non-space characters, are not all consonants and don't contain
                        ' "IDESP".
                        If bLineaTratada = False AndAlso strLinea.Replace(" ", "").Length > 2 AndAlso
                                   EsCadenaSoloLetrasConsonantes(strLinea) = False _
                                   AndAlso strLinea.IndexOf("IDESP") < 0 Then  'sino es ninguna de las anteriores la metemos en el Colection para despues comprobar si es nombre o apellidos
                            colLineasPendientes.Add(strLinea)
                        End If
                    End If
                End If
                bLineaTratada = False
            Next

            For Each strLinea In colLineasPendientes

                ' Same rotation as in the first pass. While the given name has fewer than 4
                ' characters, each leftover letters-only line of more than 3 characters drops it,
                ' moves the surnames up and becomes the second surname.
                If strLinea.Length > 3 AndAlso EsCadenaSoloLetras(strLinea) AndAlso EsCadenaSoloLetrasConsonantes(strLinea) = False Then
                    'como nos ha quedado una linea que solo tiene letras y longitud mayor de 4 y no es solo consonanes
                    'lo mas probable es que sea el nombre
                    If _DNI.NombrePropioBis.Length < 4 Then
                        _DNI.NombrePropioBis = _DNI.NombreApellidoPrimeroBis
                        _DNI.NombreApellidoPrimeroBis = _DNI.NombreApellidoSegundoBis
                        _DNI.NombreApellidoSegundoBis = strLinea
                    End If

                Else  'sino es el nombre
                    'compruebo si es un Numero
                    strCadAux = strLinea.Replace(" ", "")
                    ' A 7- or 8-character number, once spaces are removed, fills the first empty
                    ' field in this order: document number, issue date, expiry date.
                    If strCadAux.Length = 8 Or strCadAux.Length = 7 Then
                        If IsNumeric(strCadAux) Then
                            If String.IsNullOrEmpty(_DNI.NumerDocumentoCaraA) Then
                                _DNI.NumerDocumentoCaraA = strCadAux
                            ElseIf String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
                                _DNI.FechaExpedicion = strCadAux
                            ElseIf String.IsNullOrEmpty(_DNI.FechaCaducidad) Then
                                _DNI.FechaCaducidad = strCadAux
                            End If

                        ElseIf Char.IsLetter(strCadAux, strCadAux.Length - 1) Then
                            strCadAux = strCadAux.Substring(0, strCadAux.Length - 1)
                            'suprimimos la ultima Letra
                            'QUITAMOS LAS LETRAS MAS COMUNES POR SI LEE UN NUMERO COMO LETRA 
                            strCadAux = strCadAux.Replace("D", "0")
                            strCadAux = strCadAux.Replace("S", "5")
                            strCadAux = strCadAux.Replace("Q", "0")
                            strCadAux = strCadAux.Replace("Z", "2")
                            strCadAux = strCadAux.Replace("B", "8")
                            strCadAux = strCadAux.Replace("O", "0")
                            strCadAux = strCadAux & Trim(strLinea)(strLinea.Length - 1)
                            _DNI.NumerDocumentoCaraA = strCadAux

                        End If
                    ElseIf String.IsNullOrEmpty(_DNI.FechaExpedicion) AndAlso strLinea.IndexOf("XPE") >= 0 Then

                        ' The marker text is removed longest first so no fragment of it remains.
                        ' Example: "EXPED 11 22 3344" gives "11223344".
                        _DNI.FechaExpedicion = strLinea.Replace("EXPED", "")
                        'compruebo que no se quedo solo XPED
                        _DNI.FechaExpedicion = _DNI.FechaExpedicion.Replace("XPED", "")
                        _DNI.FechaExpedicion = _DNI.FechaExpedicion.Replace("EXPE", "").Replace(" ", "")

                    ElseIf String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso strLinea.IndexOf("VA") >= 0 Then

                        'es la fecha de Caducidad
                        _DNI.FechaCaducidad = strLinea.Replace("VAL", "")
                        'por si lee solo una "VA"
                        _DNI.FechaCaducidad = _DNI.FechaCaducidad.Replace("VA", "")
                        'compruebo que no se quedo solo AL
                        _DNI.FechaCaducidad = _DNI.FechaCaducidad.Replace("AL", "").Replace(" ", "")

                    ElseIf strCadAux.Length > 8 And strCadAux.Length < 11 Then 'comprobamos si es uno de los dos num de documento que siempre estan al final de la cara

                        ' For 9 or 10 characters only the last 9 are kept; if they are all digits
                        ' they are stored directly as the number.
                        strCadAux = Right(strCadAux, 9)
                        If IsNumeric(strCadAux) Then
                            _DNI.NumerDocumentoCaraA = strCadAux
                        ElseIf Char.IsLetter(strCadAux, 8) Then
                            strCadAux = strCadAux.Substring(0, 8)
                            strCadAux = ArreglarPosibleNumero(strCadAux)
                            If IsNumeric(strCadAux) Then
                                strCadAux = strCadAux & Trim(strLinea)(strLinea.Length - 1)
                                _DNI.NumerDocumentoCaraA = strCadAux
                            End If
                        End If
                    End If

                End If
            Next

            ' Cleanup runs once at the end, after both passes, so the rotations above work on the
            ' raw OCR text.
            _DNI.NombrePropioBis = ArreglarNombresyApellidosCaraA(_DNI.NombrePropioBis)
            _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosCaraA(_DNI.NombreApellidoPrimeroBis)
            _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosCaraA(_DNI.NombreApellidoSegundoBis)

        Catch ex As Exception

        End Try

        Return ocrResultado
    End Function

    ''' <summary>
    ''' Esta funcion se encargara de asignar las fechas de Caducidad y Expedicion si las encuentra segun la mascara
    ''' </summary>
    ''' <param name="strcad">cadena x la que viene el OCR</param>
    ''' <returns>True si encontro fechas, False en caso contrario</returns>
    Private Function AsignarFechasDniCaraA(strcad As String) As Boolean
        Dim strFechaCaducidad As String = ""
        Dim strFechaexpedicion As String = ""
        Dim bExisteFecha As Boolean = False

        bExisteFecha = ObtenerFechasDniCarA(strcad, strFechaCaducidad, strFechaexpedicion)

        If bExisteFecha = True Then

            ' When only one date is found and the issue date is already known, the found date goes
            ' to the expiry date and the method returns at once.
            If (Not String.IsNullOrEmpty(strFechaCaducidad) And String.IsNullOrEmpty(strFechaexpedicion) And Not String.IsNullOrEmpty(_DNI.FechaExpedicion)) Then
                _DNI.FechaCaducidad = strFechaCaducidad
                Return bExisteFecha
            ElseIf Not String.IsNullOrEmpty(strFechaCaducidad) Then
                _DNI.FechaExpedicion = strFechaCaducidad
            End If
            If Not String.IsNullOrEmpty(strFechaexpedicion) Then
                _DNI.FechaCaducidad = strFechaexpedicion
            End If

        Else
            ''en principio no pongo nada de la mascara para las fechas coNtiuo
        End If
        Return bExisteFecha
    End Function

    ''' <summary>
    ''' Esta funcion se encargara de asignar la Provincia y la Fecha de Nacimiento de la linea Nºcaradnifecha
    ''' </summary>
    ''' <param name="bProvenVezdeProvNac">Pasamos true cuando las provincia llega de la linea nºcaradni( y lo asignamos a la Provincia)
    ''' y false cuando es de la linea mas8abajo y lo asignamos a Provincia de Nacimiento</param>
    ''' <returns>True si encontro Provincia,  False en caso contrario</returns>
    Private Function AsignarProvyFEchaNacDniB(STRCAD As String, bProvenVezdeProvNac As Boolean) As Boolean

        Dim strProv As String = ""
        Dim strFechaBis As String = ""


        STRCAD = LimpiarTituloFechaNacDniB(STRCAD)
        Dim bProvincia As Boolean = ObtenerProvyFechaNacDniCaraB(STRCAD, strProv, strFechaBis)


        If Not String.IsNullOrEmpty(strProv) Then
            If (EsCadenaSoloLetras(strProv) = False) Then
                ' When the province holds non-letters, a last word of 1 or 2 characters is treated
                ' as OCR noise and cut, so "MADRID 7" becomes "MADRID".
                Dim nEspacio As Integer = strProv.LastIndexOf(" ")
                'comprobamos que la Cadena no se la ultima letra de su nombre o apellido una por culpa del OCR
                If nEspacio >= 0 AndAlso strProv.Length - nEspacio <= 3 Then 'La Última Palabra mide 2 Letras O Menos.
                    strProv = strProv.Substring(0, nEspacio)
                End If

            End If
            ' The flag picks the target: True fills Provincia, False fills ProvinciaNacimiento.
            ' Every call in this file passes False.
            If bProvenVezdeProvNac = True Then
                _DNI.Provincia = QuitarAcentosLeidosOCR(strProv).Trim
            Else
                _DNI.ProvinciaNacimiento = QuitarAcentosLeidosOCR(strProv).Trim
            End If

        End If

        ' The birth date goes to FechaNacimientoCaraA after digit correction, whichever province
        ' target was chosen.
        If Not String.IsNullOrEmpty(strFechaBis) Then
            _DNI.FechaNacimientoCaraA = ArreglarPosibleNumero(strFechaBis)
        End If
        ' The result comes from ObtenerProvyFechaNacDniCaraB, not from whether anything was
        ' assigned here.
        Return bProvincia
    End Function

    ''' <summary>
    ''' Esta funcion se encargara de asignar de asignar el nombre de los padres y el Sexo
    ''' </summary>
    ''' <param name="STRCAD"></param>
    ''' <returns>True si encontro letras al final, False en caso contrario</returns>
    Private Function AsignarPadresySexoDniB(STRCAD As String) As Boolean

        ' Set to True only when the line has a space and its last word is at most 4 characters.
        ' Other layouts return False even when the parents and sex are assigned.
        Dim bLetrasFinal As Boolean = False
        Dim strCad1 As String = ""
        Dim nLPposic As Integer, strSexo As String = ""


        ' Lines of 3 characters or fewer return False without touching the parents or the sex.
        If STRCAD.Length <= 3 Then
            Return bLetrasFinal
        End If


        STRCAD = LimpiarTituloPadresSexoDniB(STRCAD)


        nLPposic = STRCAD.Trim.LastIndexOf(" ")

        If nLPposic < 0 Then
            strSexo = STRCAD.Trim
            ' "VM" and "MF" must be tested before a single "V" or "F", or "MF" would lose its "M".
            ' "VNI" and a trailing "WII" are read as "VM", with 3 characters removed.
            If strSexo.EndsWith("VM") Or strSexo.EndsWith("MF") Then 'comprobamos si tiene el separador o suciedad del separador( W II)
                strSexo = STRCAD.Substring(STRCAD.Length - 2, 2)
                strCad1 = STRCAD.Substring(0, STRCAD.Length - 2)
            ElseIf strSexo.EndsWith("V") Or strSexo.EndsWith("F") Then 'comprobamos si tiene el separador o suciedad del separador( W II)
                strSexo = STRCAD.Substring(STRCAD.Length - 1, 1)
                strCad1 = STRCAD.Substring(0, STRCAD.Length - 1)
            ElseIf strSexo = "VNI" Or strSexo.EndsWith("WII") Then '1 es al contrario
                strSexo = "VM"
                strCad1 = STRCAD.Substring(0, STRCAD.Length - 3)
            Else
                strSexo = ""
                strCad1 = STRCAD
            End If
        Else
            strSexo = STRCAD.Substring(nLPposic + 1, STRCAD.Length - nLPposic - 1).Trim
            ' A last word of 3 or 4 characters is the sex block; "V04" and "V44" are also read as
            ' "VM". If it isn't recognized, the sex is empty and the whole line stays as the
            ' parents.
            If strSexo.Length > 2 AndAlso strSexo.Length <= 4 Then 'comprobamos que ha leido el sexo
                If strSexo.EndsWith("VM") Or strSexo.EndsWith("MF") Then 'comprobamos si tiene el separador o suciedad del separador( W II)
                    strSexo = STRCAD.Substring(STRCAD.Length - 2, 2)
                    strCad1 = STRCAD.Substring(0, nLPposic).Trim 'lo pasamos a la Raiz para Tratarlo aqui
                ElseIf strSexo.EndsWith("V") Or strSexo.EndsWith("F") Then 'comprobamos si tiene el separador o suciedad del separador( W II)
                    strSexo = STRCAD.Substring(STRCAD.Length - 1, 1)
                    strCad1 = STRCAD.Substring(0, nLPposic).Trim 'lo pasamos a la Raiz para Tratarlo aqui
                ElseIf strSexo = "V04" OrElse strSexo = "V44" OrElse strSexo = "VNI" OrElse strSexo.EndsWith("WII") Then '1 es al contrario
                    strSexo = "VM"
                    strCad1 = STRCAD.Substring(0, nLPposic).Trim 'lo pasamos a la Raiz para Tratarlo aqui
                Else
                    strSexo = ""
                    strCad1 = STRCAD
                End If
                bLetrasFinal = True
            ElseIf strSexo.Length > 2 Then ' Aqui vendrian lo q esten pegados
                If strSexo.EndsWith("VM") Or strSexo.EndsWith("MF") Then 'comprobamos si tiene el separador o suciedad del separador( W II)
                    strSexo = STRCAD.Substring(STRCAD.Length - 2, 2)
                    strCad1 = STRCAD.Substring(0, STRCAD.Length - 2).Trim 'lo pasamos a la Raiz para Tratarlo aqui
                ElseIf strSexo.EndsWith("V") Or strSexo.EndsWith("F") Then 'comprobamos si tiene el separador o suciedad del separador( W II)
                    strSexo = STRCAD.Substring(STRCAD.Length - 1, 1)
                    strCad1 = STRCAD.Substring(0, STRCAD.Length - 1) 'lo pasamos a la Raiz para Tratarlo aqui
                Else
                    strSexo = ""
                    strCad1 = STRCAD
                End If
            Else 'Aqui le quitamos el sexo porque no lo encontro

                ' A last word of 1 or 2 characters is kept as the sex as read and removed from the
                ' parents' text, together with a trailing single " V", " F" or " M". Example:
                ' "JUAN / MARIA VM" gives parents "JUAN / MARIA" and sex "VM".
                strCad1 = STRCAD.Substring(0, nLPposic).Trim
                If strCad1.EndsWith(" V") Or strCad1.EndsWith(" F") Or strCad1.EndsWith(" M") Then 'comprobamos si tiene el separador o suciedad del separador( W II)
                    strCad1 = strCad1.Substring(0, strCad1.Length - 2)
                End If

                bLetrasFinal = True

            End If
        End If

        'QUito posibles errores en el primer I que se lee como un 1 o como /
        strCad1 = strCad1.Replace(" I ", " / ")
        strCad1 = strCad1.Replace(" 1 ", " / ")
        strCad1 = strCad1.Replace(" ¡", " / ")
        'compruebo si se le ha colado el Numero de Dni
        If strCad1.EndsWith(" E") Then
            strCad1 = strCad1.Substring(0, strCad1.Length - 2).Trim()
        End If

        _DNI.NombrePadres = QuitarAcentosLeidosOCR(strCad1)
        _DNI.NombrePadres = ArreglarSilabas(_DNI.NombrePadres)
        'QUITO LOS POSIBLES NUMEROS FINALES 
        _DNI.NombrePadres = LimpiarNumeroFinalPadres_DniB(_DNI.NombrePadres)

        _DNI.SexoCaraB = strSexo

        Return bLetrasFinal
    End Function
    ''' <summary>
    ''' Esta funcion se encargara de asignar la Provincia de Nacimiento del DNIb 
    ''' </summary>
    ''' <returns>True si encontro letras al final, False en caso contrario</returns>
    Private Function AsignarProvinciaDniB(STRCAD As String) As Boolean

        Dim bLetrasFinal As Boolean = False
        Dim strLinea As String = ""
        Dim nLPposic As Integer

        ' The last word is dropped first. If the word before it isn't letters only, it is dropped
        ' too, so "SANTA CRUZ 38" gives "SANTA CRUZ". A line with no space is kept whole.
        ' Provincia is always overwritten; True means what remains is letters only.
        nLPposic = STRCAD.LastIndexOf(" ") 'localizamos el ultimo espacio

        If nLPposic < 0 Then 'si NO Hay Espacios, Coge La Cadena Entera.
            strLinea = STRCAD.Trim()
        Else
            strLinea = STRCAD.Substring(0, nLPposic).Trim 'Y Solo Con Los Posteriores.
            'esta provicia puede tener mas de dos palabras
            nLPposic = strLinea.LastIndexOf(" ")
            If nLPposic >= 0 Then
                If Not EsCadenaSoloLetras(strLinea.Substring(nLPposic, strLinea.Length - nLPposic)) Then
                    strLinea = STRCAD.Substring(0, nLPposic + 1).Trim()
                End If

            End If


        End If


        If EsCadenaSoloLetras(strLinea) = True Then 'si la cadena tiene solo letras
            bLetrasFinal = True
        End If
        _DNI.Provincia = ArreglarInicioLocyProvincia(strLinea)

        Return bLetrasFinal
    End Function


#End Region

#Region "Cara trasera del DNI"

    ''' <summary>
    ''' Obtiene el dato de los campos del DNI de la cara B
    '''          LugarNacimiento,ProvinciaNacimiento,FechaNacimiento,NombrePadres,Sexo,
    '''          Domicilio,Localidad,Provincia y las lineas ICAO
    ''' </summary>
    Public Function ObtenerDatosDniB(arrOCRLimp As String()) As Resultado

        Dim ocrResultado As New Resultado
        Dim strLinea As String = ""
        ocrResultado.Codigo = EResultado.Correcto
        Dim nCamposNoLeidos As Integer = 0
        Dim bLineaTratada As Boolean = False
        Dim N As Integer = 0
        Dim colLineasPendientes As New Collection
        Dim nLineaICAO As Integer = 0
        Try
            Try
                'si las lineas no empiezan por letras tienen la columna del titulo
                If Not EsCadenaSoloLetrasSinAcentos(arrOCRLimp(0).Substring(0, 1)) OrElse Not EsCadenaSoloLetrasSinAcentos(arrOCRLimp(1).Substring(0, 1)) OrElse Not EsCadenaSoloLetrasSinAcentos(arrOCRLimp(2).Substring(0, 2)) Then
                    arrOCRLimp = LimpiarArrayOCRColumnaTituloDniB(arrOCRLimp)
                End If
            Catch ex As Exception

            End Try

            If arrOCRLimp(0).IndexOf("<") > 0 AndAlso arrOCRLimp(1).IndexOf("<") > 0 Then
                'las lineas ICAO vienen al principio
                If arrOCRLimp.GetUpperBound(0) >= 8 Then
                    If AsignarPrimeraLineaICAO(arrOCRLimp(0)) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    If AsignarSegundaLineaICaODniB(arrOCRLimp(1)) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    If AsignarTerceraLineaICaODniB(arrOCRLimp(2)) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    If AsignarProvinciaDniB(arrOCRLimp(3)) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    _DNI.Localidad = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(7), False)
                    If _DNI.Localidad = "" Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    If AsignarPadresySexoDniB(arrOCRLimp(5)) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    AsignarDomicio(arrOCRLimp(6))
                    _DNI.LugarNacimiento = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(4), False)
                    If _DNI.LugarNacimiento = "" Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    If AsignarProvyFEchaNacDniB(arrOCRLimp(8), False) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                End If

            ElseIf arrOCRLimp.GetUpperBound(0) = 8 Or arrOCRLimp.GetUpperBound(0) = 7 Then

                If EsLineaPadresSexo(arrOCRLimp(arrOCRLimp.GetUpperBound(0))) Then
                    'los padres y el sexo vienen en la ultima linea
                    If AsignarPadresySexoDniB(arrOCRLimp(arrOCRLimp.GetUpperBound(0))) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    _DNI.LugarNacimiento = ArreglarPosibleLetras(EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(0), True))
                    If _DNI.LugarNacimiento = "" Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    If AsignarProvyFEchaNacDniB(arrOCRLimp(1), False) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    AsignarDomicio(arrOCRLimp(2))
                    _DNI.Localidad = ArreglarPosibleLetras(EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(3), True))
                    If _DNI.Localidad = "" Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    Else
                        _DNI.Localidad = QuitarAcentosLeidosOCR(_DNI.Localidad)
                    End If
                    If AsignarProvinciaDniB(arrOCRLimp(4)) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If

                    ' Nine lines leave room for all three MRZ lines. With eight, only two remain.
                    ' If the first looks like the MRZ start, or is only letters once '<' is
                    ' removed, only the country and the document number from the next line are
                    ' kept. Otherwise the next line is read as the third MRZ line, unless it
                    ' contains "ESP<" and has other characters, in which case it is the second.
                    If arrOCRLimp.Length = 9 Then
                        If AsignarPrimeraLineaICAO(arrOCRLimp(5)) = False Then
                            nCamposNoLeidos = nCamposNoLeidos + 1
                        End If
                        If AsignarSegundaLineaICaODniB(arrOCRLimp(6)) = False Then
                            nCamposNoLeidos = nCamposNoLeidos + 1
                        End If
                        If AsignarTerceraLineaICaODniB(arrOCRLimp(7)) = False Then
                            nCamposNoLeidos = nCamposNoLeidos + 1
                        End If
                    ElseIf arrOCRLimp(5).IndexOf("ID<ESP") >= 0 Or EsCadenaSoloLetras(arrOCRLimp(5).Replace("<", "")) Then
                        _DNI.CodigoPaisOCRB = "ESP"
                        _DNI.NumerDocumentoOCRB = arrOCRLimp(6).Replace("<", "").Trim()
                    Else
                        If AsignarPrimeraLineaICAO(arrOCRLimp(5)) = False Then
                            nCamposNoLeidos = nCamposNoLeidos + 1
                        End If
                        If arrOCRLimp(6).IndexOf("ESP<") < 0 Or EsCadenaSoloLetras(arrOCRLimp(6).Replace("<", "")) Then
                            If AsignarTerceraLineaICaODniB(arrOCRLimp(6)) = False Then
                                nCamposNoLeidos = nCamposNoLeidos + 1
                            End If
                        ElseIf AsignarSegundaLineaICaODniB(arrOCRLimp(6)) = False Then
                            nCamposNoLeidos = nCamposNoLeidos + 1
                        End If
                    End If

                Else
                    _DNI.LugarNacimiento = ArreglarPosibleLetras(EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(0), True))
                    If _DNI.LugarNacimiento = "" Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    If AsignarProvyFEchaNacDniB(arrOCRLimp(1), False) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    If AsignarPadresySexoDniB(arrOCRLimp(2)) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If
                    AsignarDomicio(arrOCRLimp(3))
                    _DNI.Localidad = ArreglarPosibleLetras(EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(4), True))
                    If _DNI.Localidad = "" Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    Else
                        _DNI.Localidad = QuitarAcentosLeidosOCR(_DNI.Localidad)
                    End If
                    If AsignarProvinciaDniB(arrOCRLimp(5)) = False Then
                        nCamposNoLeidos = nCamposNoLeidos + 1
                    End If

                    If arrOCRLimp.Length = 9 Then
                        If AsignarPrimeraLineaICAO(arrOCRLimp(6)) = False Then
                            nCamposNoLeidos = nCamposNoLeidos + 1
                        End If
                        If AsignarSegundaLineaICaODniB(arrOCRLimp(7)) = False Then
                            nCamposNoLeidos = nCamposNoLeidos + 1
                        End If
                        If AsignarTerceraLineaICaODniB(arrOCRLimp(8)) = False Then
                            nCamposNoLeidos = nCamposNoLeidos + 1
                        End If
                    ElseIf arrOCRLimp(6).IndexOf("ID<ESP") >= 0 Or EsCadenaSoloLetras(arrOCRLimp(6).Replace("<", "")) Then
                        _DNI.CodigoPaisOCRB = "ESP"
                        _DNI.NumerDocumentoOCRB = arrOCRLimp(7).Replace("<", "").Trim()
                    Else
                        If AsignarPrimeraLineaICAO(arrOCRLimp(6)) = False Then
                            nCamposNoLeidos = nCamposNoLeidos + 1
                        End If
                        If arrOCRLimp(7).IndexOf("ESP<") < 0 Or EsCadenaSoloLetras(arrOCRLimp(7).Replace("<", "")) Then
                            If AsignarTerceraLineaICaODniB(arrOCRLimp(7)) = False Then
                                nCamposNoLeidos = nCamposNoLeidos + 1
                            End If
                        ElseIf AsignarSegundaLineaICaODniB(arrOCRLimp(7)) = False Then
                            nCamposNoLeidos = nCamposNoLeidos + 1
                        End If
                    End If
                End If

            ElseIf EsCaraBLeidaenColumnas(arrOCRLimp) Then
                'la cara B se ha leido en columnas
                _DNI.LugarNacimiento = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(0), False)
                If _DNI.LugarNacimiento = "" Then
                    nCamposNoLeidos = nCamposNoLeidos + 1
                End If
                _DNI.Provincia = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(1), False)
                If _DNI.Provincia = "" Then
                    nCamposNoLeidos = nCamposNoLeidos + 1
                End If
                If AsignarPadresySexoDniB(arrOCRLimp(2)) = False Then
                    nCamposNoLeidos = nCamposNoLeidos + 1
                End If
                AsignarDomicio(arrOCRLimp(3))
                _DNI.Localidad = EsCadenaSoloLetrasconSuciedadAlInicio(arrOCRLimp(4), False)
                If _DNI.Localidad = "" Then
                    nCamposNoLeidos = nCamposNoLeidos + 1
                Else
                    _DNI.Localidad = QuitarAcentosLeidosOCR(_DNI.Localidad)
                End If
                If AsignarProvyFEchaNacDniB(arrOCRLimp(5), False) = False Then
                    nCamposNoLeidos = nCamposNoLeidos + 1
                End If
                If EsLineaSexo(arrOCRLimp(6)) Then
                    _DNI.SexoCaraB = arrOCRLimp(6)
                Else
                    _DNI.SexoCaraB = arrOCRLimp(7)
                End If
                If AsignarPrimeraLineaICAO(arrOCRLimp(8)) = False Then
                    nCamposNoLeidos = nCamposNoLeidos + 1
                End If
                If AsignarSegundaLineaICaODniB(arrOCRLimp(9)) = False Then
                    nCamposNoLeidos = nCamposNoLeidos + 1
                End If
                If AsignarTerceraLineaICaODniB(arrOCRLimp(10)) = False Then
                    nCamposNoLeidos = nCamposNoLeidos + 1
                End If

            Else
                'recorremos las lineas una a una
                For N = 0 To arrOCRLimp.GetUpperBound(0)
                    strLinea = Trim(arrOCRLimp(N))

                    If EsLineaSexo(strLinea) Then
                        _DNI.SexoCaraB = strLinea
                        bLineaTratada = True
                    End If

                    If strLinea.Replace(" ", "").Length <= 3 Then
                        bLineaTratada = True
                    End If

                    ' The first line with a '<' after index 0 starts the MRZ. The next one or two
                    ' lines are taken as its continuation if they also contain '<' and two more
                    ' lines exist. Return values are ignored on this path.
                    If nLineaICAO = 0 And strLinea.IndexOf("<") > 0 Then
                        'primera linea ICAO
                        nLineaICAO = 1
                        AsignarPrimeraLineaICAO(strLinea)
                        bLineaTratada = True
                        If arrOCRLimp.GetUpperBound(0) - N >= 2 AndAlso arrOCRLimp(N + 1).IndexOf("<") > 0 Then
                            AsignarSegundaLineaICaODniB(arrOCRLimp(N + 1))
                            If arrOCRLimp(N + 2).IndexOf("<") > 0 Then
                                AsignarTerceraLineaICaODniB(arrOCRLimp(N + 2))
                                N = N + 2
                                nLineaICAO = 3
                            Else
                                N = N + 1
                                nLineaICAO = 2
                            End If
                        End If
                    End If

                    ' A space-free line containing "IIIIIII" is skipped, and so is a first line
                    ' that fails the name test.
                    If (strLinea.IndexOf(" ") < 0 AndAlso strLinea.IndexOf("IIIIIII") >= 0) OrElse (EsCadenaSoloLetrasNombresValidos(strLinea) = False AndAlso N = 0) Then
                        bLineaTratada = True
                    End If

                    ' Parents are looked for only while still empty. A birth province already set
                    ' is enough to treat the line as the parents' line. If the line instead looks
                    ' like an address while the address is still empty, it becomes the address,
                    ' and the parents are taken from the last line if that line has no '<'.
                    If bLineaTratada = False AndAlso String.IsNullOrEmpty(_DNI.NombrePadres) Then
                        If Not String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) OrElse (EsCadenaSoloLetrasConSeparadorPadres(LimpiarNumeroFinalPadres_DniB(strLinea)) AndAlso EsLineaPadresSexo(strLinea)) Then
                            If String.IsNullOrEmpty(_DNI.Domicilio) AndAlso EsCadenaDomicilio(strLinea, True) Then
                                AsignarDomicio(strLinea)
                                bLineaTratada = True
                                'los padres estaran en la ultima linea
                                strLinea = Trim(arrOCRLimp(arrOCRLimp.GetUpperBound(0)))
                                If strLinea.IndexOf("<") < 0 AndAlso (EsCadenaSoloLetrasConSeparadorPadres(LimpiarNumeroFinalPadres_DniB(strLinea)) OrElse EsLineaPadresSexo(strLinea)) Then
                                    AsignarPadresySexoDniB(strLinea)
                                    bLineaTratada = True
                                End If
                            Else
                                AsignarPadresySexoDniB(strLinea)
                                bLineaTratada = True
                            End If
                        End If
                    End If

                    If bLineaTratada = False AndAlso EsCadenaSoloLetras(strLinea) Then
                        ' Letters-only lines fill, in order: birthplace (only from the first two
                        ' lines), birth province, town and province.
                        If N <= 1 AndAlso String.IsNullOrEmpty(_DNI.LugarNacimiento) Then
                            _DNI.LugarNacimiento = strLinea
                            bLineaTratada = True
                        ElseIf String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) Then
                            _DNI.ProvinciaNacimiento = ArreglarInicioNombres(strLinea)
                            bLineaTratada = True
                        ElseIf String.IsNullOrEmpty(_DNI.Localidad) Then
                            _DNI.Localidad = strLinea
                            bLineaTratada = True
                        ElseIf String.IsNullOrEmpty(_DNI.Provincia) Then
                            _DNI.Provincia = strLinea
                            bLineaTratada = True
                        End If
                    End If

                    ' While neither the birth date nor the birth province is set, the line is
                    ' treated as the birth province and date line. It is marked handled even when
                    ' it was too short to parse.
                    If bLineaTratada = False AndAlso String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) AndAlso String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) Then
                        If strLinea.Length > 4 OrElse EsCadenaSoloLetras(strLinea) Then
                            AsignarProvyFEchaNacDniB(strLinea, False)
                        End If
                        bLineaTratada = True
                    End If

                    If bLineaTratada = False AndAlso String.IsNullOrEmpty(_DNI.FechaNacimientoCaraA) AndAlso IsNumeric(strLinea) Then
                        _DNI.FechaNacimientoCaraA = strLinea.Trim()
                        bLineaTratada = True
                    End If

                    ' The first line still unhandled becomes the address.
                    If bLineaTratada = False AndAlso String.IsNullOrEmpty(_DNI.Domicilio) Then
                        AsignarDomicio(strLinea)
                        bLineaTratada = True
                    End If

                    If bLineaTratada = False AndAlso String.IsNullOrEmpty(_DNI.Provincia) AndAlso Not String.IsNullOrEmpty(_DNI.Localidad) AndAlso Not IsNumeric(strLinea) Then
                        AsignarProvinciaDniB(strLinea)
                        bLineaTratada = True
                    End If

                    If bLineaTratada = False Then 'la guardamos para comprobarla despues
                        colLineasPendientes.Add(strLinea)
                    End If
                    bLineaTratada = False
                Next

                ' Second pass: parents are still empty and a leftover line of more than 4
                ' characters with non-letters exists. If the address read earlier is letters only
                ' once trailing numbers are removed, it was the parents' line: it moves to the
                ' parents and the leftover becomes the address.
                For Each strLinea In colLineasPendientes
                    bLineaTratada = False
                    'si el domicilio tiene solo letras seguramente sean los padres
                    If String.IsNullOrEmpty(_DNI.NombrePadres) AndAlso EsCadenaSoloLetras(strLinea) = False AndAlso strLinea.Length > 4 AndAlso Not String.IsNullOrEmpty(_DNI.Domicilio) Then
                        Dim strPadres As String = LimpiarNumeroFinalPadres_DniB(_DNI.Domicilio)
                        If EsCadenaSoloLetras(strPadres) Then
                            _DNI.NombrePadres = strPadres
                            AsignarDomicio(strLinea)
                            bLineaTratada = True
                        End If
                    End If
                Next
            End If

        Catch ex As Exception

        End Try

        Return ocrResultado
    End Function

    ''' <summary>
    ''' Esta funcion se encargara de asignar de reconocer la primera linea del ICAO del reverso del DNI,
    ''' separandolo del Numero de Documento y asignar su digitoControl
    ''' </summary>
    ''' <returns>True si encontro numero, False en caso contrario</returns>
    Private Function AsignarPrimeraLineaICAO(STRCAD As String) As Boolean
        Dim bCompleta As Boolean = False
        Dim strCad1 As String = ""

        If String.IsNullOrEmpty(STRCAD) Then
            Return bCompleta
        End If


        ' glProcesarMRZ keeps the line across calls. Once it holds a 30-character line, the length
        ' of an ID-card MRZ line, only another 30-character read replaces it, so a later shorter
        ' read cannot overwrite a complete one.
        If Not String.IsNullOrEmpty(glProcesarMRZ.PrimeraLineaMRZ) AndAlso (glProcesarMRZ.PrimeraLineaMRZ.Length = 30) Then
            ' el 2 ocr estaria mejor segun el formulario,
            If STRCAD.Length = 30 Then
                glProcesarMRZ.PrimeraLineaMRZ = STRCAD
            End If
        Else
            glProcesarMRZ.PrimeraLineaMRZ = STRCAD
        End If


        ' The document type letters come from the first two characters, before the fillers and
        ' "IDESP" are removed. With 2 characters or fewer they are not set.
        strCad1 = STRCAD.Replace(" ", "")
        If strCad1.Length > 2 Then
            _DNI.LetrasTipoDocumentoMRZ = ArreglarPosibleLetras(strCad1.Substring(0, 2))
        End If

        strCad1 = strCad1.Replace("<", "")
        strCad1 = strCad1.Replace("IDESP", "")

        ' After '<' and "IDESP" are removed, the length decides the split. Example:
        ' "IDESP12345678Z5<<<<" leaves "12345678Z5" (10), giving number "12345678Z" and check
        ' digit "5". With 9 characters there is no check digit. With more than 10, the last 10 are
        ' used the same way but False is returned. Under 9, the raw text is stored and False is
        ' returned.
        Dim N As Integer = strCad1.Length

        'Almacenar Numero y Dígito de Control.
        'Cogemos Los 8 Primeros Números y el 9° o el 10°, si el DNI es Nuevo ó Antiguo.
        Select Case N
            Case 10
                ' Only the first 8 characters get digit correction; the 9th is kept as read
                ' because it is the letter.
                _DNI.NumerDocumentoOCRB = ArreglarPosibleNumero(strCad1.Substring(0, 8)) & strCad1.Substring(8, 1)
                _DNI.DigitoControl1NumDocOCRB = strCad1.Substring(N - 1, 1)
                bCompleta = True

            Case 9
                _DNI.NumerDocumentoOCRB = ArreglarPosibleNumero(strCad1.Substring(0, 8)) & strCad1.Substring(8, 1)
                bCompleta = True

            Case Is < 9
                _DNI.NumerDocumentoOCRB = strCad1
            Case Is > 10
                _DNI.NumerDocumentoOCRB = ArreglarPosibleNumero(strCad1.Substring(N - 10, 8)) & strCad1.Substring(N - 2, 1)
                _DNI.DigitoControl1NumDocOCRB = strCad1.Substring(N - 1, 1)
        End Select

        If String.IsNullOrEmpty(_DNI.DigitoControl1NumDocOCRB) = False Then
            _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(_DNI.DigitoControl1NumDocOCRB)
        End If


        Return bCompleta
    End Function

    ''' <summary>
    ''' Esta funcion se encargara de asignar  de leer la segunda linea del ICAO del reverso del DNI, con las demás lineas
    ''' y asignar su digitoControl
    ''' </summary>
    ''' <returns>True si encontro numero, False en caso contrario</returns>
    Private Function AsignarSegundaLineaICaODniB(STRCAD As String) As Boolean
        Dim bcompleta As Boolean = False

        If String.IsNullOrEmpty(STRCAD) Then

            Return bcompleta
        End If


        ' Same replacement rule as for the first MRZ line.
        If Not String.IsNullOrEmpty(glProcesarMRZ.SegundaLineaMRZ) AndAlso (glProcesarMRZ.SegundaLineaMRZ.Length = 30) Then
            ' el 2 ocr estaria mejor segun el formulario,
            If STRCAD.Length = 30 Then
                glProcesarMRZ.SegundaLineaMRZ = STRCAD
            End If
        Else
            glProcesarMRZ.SegundaLineaMRZ = STRCAD
        End If

        STRCAD = STRCAD.Replace(" ", "")

        ' Without any '<' the line is still stored in glProcesarMRZ above, but no field is parsed
        ' and False is returned.
        Dim nLPosic As Integer = STRCAD.IndexOf("<")
        If nLPosic = -1 Then
            Return bcompleta
        End If

        Dim N As Integer = nLPosic
        Select Case N
            ' A first '<' at index 18 is the full layout: birth date 0-5, its check digit 6, sex
            ' 7, expiry 8-13, its check digit 14, nationality 15-17; the composite check digit is
            ' the last character of the line.
            Case 18   'Número Completo, Legible e Interpretable.
                _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))

                bcompleta = True

            ' Case order matters: values below 18 stop here, so only 19 and 20 reach the "Is <=
            ' 20" branch. A first '<' beyond index 20 matches no case, leaves every field
            ' untouched and returns False.
            Case Is < 18  'Número ICAO Incompleto.
                Dim nPosicESP As Integer = STRCAD.IndexOf("ESP")
                If nPosicESP > 0 Then
                    _DNI.CodigoPaisOCRB = "ESP"
                Else
                    nPosicESP = nPosicESP
                End If
                ' Fields are read only as far as the characters before the first '<' reach. 15 or
                ' more give both dates, the sex and their check digits; 8 to 14 give the birth
                ' date, its check digit and the sex; 6 or 7 give the birth date only; under 6
                ' nothing is set. This path never returns True.
                Select Case N  'Las Fechas llevan en Orden los Datos y Digitoa Pares.
                    Case Is >= 15 'Si Al Menos Coge Las Fechas Y Digitoas de Control, Decidir Más Tarde la Alternativa.
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = STRCAD.Substring(7, 1) 'AQUI no se requiere arreglar el sexo si algo leyo estara bien XQ hay mas ocr en diferentes contenedores
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))

                    Case Is >= 8
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))

                        'Decidir que hacer con la siguiente posición, mas abajo.
                        _DNI.SexoOCRB = ArreglarPosibleLetras(STRCAD.Substring(7, 1)) 'el sexo solo puede ser una letra
                        If IsNumeric(_DNI.SexoOCRB) Then
                            _DNI.SexoOCRB = "M" 'no puede haber sexo numerico
                        End If

                    Case Is >= 6 'Si Al Menos Coge Las Fechas, Decidir Más Tarde la Alternativa.
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                End Select

            Case Is <= 20 'Número ICAO superior al estándar, al detectar el sexo da igual que sean letras,
                'la cadena tendra ocr.
                Select Case N

                    Case 20  'Número Con Todas Las Fechas y un Digito de Control Más Partido.
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                        _DNI.SexoOCRB = "M"
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(10, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(16, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(17, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        bcompleta = True

                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))

                    ' With 19 characters before the first '<' there is one extra character. If
                    ' characters 7 and 8 are both digits, the sex is fixed to "M" and the expiry
                    ' is read from index 9. If character 8 is a letter, it is taken as the sex.
                    ' Otherwise nothing is assigned and False is returned.
                    Case 19
                        If IsNumeric(STRCAD.Substring(7, 2)) = True Then

                            _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                            _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                            _DNI.SexoOCRB = "M"
                            _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                            _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                            _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                            _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                            bcompleta = True

                        ElseIf Char.IsLetter(STRCAD(8)) Then

                            _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                            _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                            _DNI.SexoOCRB = STRCAD(8)
                            _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                            _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                            _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                            _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                            bcompleta = True

                        End If

                End Select

        End Select

        Return bcompleta
    End Function

    ''' <summary>
    ''' Esta funcion se encargara de asignar de leer la tercera linea del ICAO del reverso del DNI,
    ''' separandolo todos los campos y asignar su digitoControl
    ''' y asignar su digitoControl
    ''' </summary>
    ''' <returns>True si encontro numero, False en caso contrario</returns>
    Private Function AsignarTerceraLineaICaODniB(STRCAD As String) As Boolean
        Dim bcompleta As Boolean = False
        Dim strNomyApell As String = ""

        If String.IsNullOrEmpty(STRCAD) Then
            Return bcompleta
        End If


        ' Same replacement rule as for the first MRZ line.
        If Not String.IsNullOrEmpty(glProcesarMRZ.TereceraLineaMRZ) AndAlso (glProcesarMRZ.TereceraLineaMRZ.Length = 30) Then
            ' el 2 ocr estaria mejor segun el formulario,
            If STRCAD.Length = 30 Then
                glProcesarMRZ.TereceraLineaMRZ = STRCAD
            End If
        Else
            glProcesarMRZ.TereceraLineaMRZ = STRCAD
        End If


        ' The '<' test runs before spaces are removed. A line with no '<' is recorded globally but
        ' no name field is parsed from it.
        Dim ii As Integer = STRCAD.IndexOf("<")
        If ii = -1 Then
            Return bcompleta
        End If

        'Quito los Espacios.
        STRCAD = STRCAD.Replace(" ", "")

        ' MRZ name lines are padded with '<'. A line that ends in a letter filled every position,
        ' so the name may be cut short.
        If STRCAD.EndsWith("<") Then
            _DNI.EstaNombreCompletoMRZ = True
        Else
            _DNI.EstaNombreCompletoMRZ = False
        End If

        ' "<<" separates surnames from given names. Example: "GARCIA<LOPEZ<<JUAN<CARLOS<<<" gives
        ' surnames "GARCIA" and "LOPEZ" and given name "JUAN CARLOS".
        ii = STRCAD.IndexOf("<<")
        If ii >= 0 Then 'Esta Partida En Nombre y Apellidos
            ' The slice starts at the "<<" itself. Replacing every '<' with a space and trimming
            ' removes both the separator and the trailing filler.
            strNomyApell = STRCAD.Substring(ii, STRCAD.Length - ii)
            strNomyApell = strNomyApell.Replace("<", " ").Trim
            'la asignamos al NombrepropioOCRB
            _DNI.NombrePropioCaraOCRB = strNomyApell


            Dim astrIni() As String = (STRCAD.Substring(0, ii)).Split(New Char() {"<"c})

            ' Only two, or more than three, surname tokens set the return value to True. A single
            ' token or exactly three leave it False.
            Select Case astrIni.Length
                Case 2
                    'todo correcto
                    _DNI.NombreApellidoPrimeroOCRB = astrIni(0)
                    _DNI.NombreApellidoSegundoOCRB = astrIni(1)
                    bcompleta = True
                Case 3
                    _DNI.NombreApellidoSegundoOCRB = astrIni(2)
                    _DNI.NombreApellidoPrimeroOCRB = astrIni(0)
                    ' With three tokens the middle one decides the split. If EsArticulo accepts
                    ' it, it opens the second surname, so "PEREZ<DE<LEON" gives "PEREZ" and "DE
                    ' LEON". Otherwise it joins the first surname.
                    If EsArticulo(astrIni(1)) Then
                        _DNI.NombreApellidoSegundoOCRB = astrIni(1) + " " + astrIni(2)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = astrIni(0) + " " + astrIni(1)
                        If Not EsArticulo(astrIni(0)) Then
                            _DNI.NombreApellidoPrimeroConfianza = 22 ' Para que se modifique en el resultado final con acentes picaros
                        End If
                    End If

                ' A single token is taken as the first surname only; the second surname is not set
                ' here.
                Case Is < 2
                    _DNI.NombreApellidoPrimeroOCRB = astrIni(0)
                ' With more than three tokens the last one is the second surname, and all the
                ' others, in order, form the first.
                Case Is > 3
                    _DNI.NombreApellidoSegundoOCRB = astrIni(astrIni.GetUpperBound(0))
                    _DNI.NombreApellidoPrimeroOCRB = astrIni(0)
                    For Nrec = 1 To astrIni.GetUpperBound(0) - 1
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & astrIni(Nrec)
                    Next
                    bcompleta = True

            End Select

        Else 'No Esta Partida En Nombre Y Apellidos

            Dim astrIni() As String = (STRCAD.Split(New Char() {"<"c}))
            _DNI.NombreApellidoPrimeroOCRB = astrIni(0)

            ' Without "<<", ii is reused as a state: 0 while building the first surname, 1 after
            ' the first token longer than 3 characters closes it, 2 once the second surname has
            ' started. Example: "DE<LA<FUENTE<GIL<JUAN" gives "DE LA FUENTE" and "GIL JUAN". True
            ' is returned only when a second surname was found.
            ii = 0
            For Nrec = 1 To astrIni.GetUpperBound(0)

                If ii = 0 Then
                    If astrIni(Nrec).Length <= 3 Then
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & astrIni(Nrec)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & astrIni(Nrec)
                        ii = 1
                    End If

                ElseIf ii = 1 Then
                    _DNI.NombreApellidoSegundoOCRB = astrIni(Nrec)
                    bcompleta = True
                    ii = 2

                Else
                    _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoSegundoOCRB & " " & astrIni(Nrec)

                End If

            Next

        End If

        'corregimos los articulos que han quedado al final del primer apellido
        If String.IsNullOrEmpty(_DNI.NombreApellidoSegundoOCRB) = False And String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroOCRB) = False Then
            ii = _DNI.NombreApellidoPrimeroOCRB.LastIndexOf(" ")
            ' A last word of up to 3 characters in the first surname moves to the front of the
            ' second surname if EsArticulo accepts it, and an article before it moves too.
            ' Example: "GOMEZ DE LA" with "TORRE" gives a second surname of "DE LA TORRE".
            If ii > 0 AndAlso _DNI.NombreApellidoPrimeroOCRB.Length - ii <= 4 Then
                Dim straSplit() As String = _DNI.NombreApellidoPrimeroOCRB.Split(New Char() {" "c})
                If EsArticulo(straSplit(straSplit.GetUpperBound(0))) Then
                    _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(ii, _DNI.NombreApellidoPrimeroOCRB.Length - ii).Trim + " " + _DNI.NombreApellidoSegundoOCRB
                    _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, ii).Trim
                    If straSplit.Length >= 3 Then
                        If EsArticulo(straSplit(straSplit.GetUpperBound(0) - 1)) Then
                            _DNI.NombreApellidoSegundoOCRB = straSplit(straSplit.GetUpperBound(0) - 1) + " " + _DNI.NombreApellidoSegundoOCRB
                            _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, _DNI.NombreApellidoPrimeroOCRB.Length - straSplit(straSplit.GetUpperBound(0) - 1).Length)
                        End If
                    End If
                End If

            End If
        End If

        _DNI.NombrePropioCaraOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombrePropioCaraOCRB)
        _DNI.NombreApellidoPrimeroOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoPrimeroOCRB)
        _DNI.NombreApellidoSegundoOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoSegundoOCRB)

        Return bcompleta
    End Function

    ''' <summary>
    ''' Esta funcion nos asignara  el domicilio 
    ''' </summary>
    Public Sub AsignarDomicio(scad As String)

        ' Each call overwrites Domicilio; the second pass of ObtenerDatosDniB relies on this to
        ' replace an address that turned out to be the parents. The steps run in this order: OCR
        ' accent cleanup, syllable fixes, trim, then road codes.
        _DNI.Domicilio = QuitarAcentosLeidosOCR(scad)
        _DNI.Domicilio = ArreglarSilabas(_DNI.Domicilio).Trim()
        _DNI.Domicilio = ArreglarCodigoVias(_DNI.Domicilio)

    End Sub
#End Region

    ''' <summary>
    ''' Esta funcion nos determina si la cara B del dni ha sido leida en 3 columnas
    ''' </summary>
    ''' <param name="arrLin">Cara B del Dni leida linea por linea</param>
    ''' <returns>True si cumple la condicion, False en caso contrario</returns>
    Public Function EsCaraBLeidaenColumnas(arrLin() As String) As Boolean

        ' Only an array of exactly 11 elements can match; any other length returns False before
        ' elements 6 to 8 are read.
        If arrLin.GetUpperBound(0) <> 10 Then
            Return False
        End If
        If EsLineaSexo(arrLin(6)) Then
            If arrLin(8).IndexOf("<") > 0 Then
                If arrLin.GetUpperBound(0) = 10 Then
                    Return True
                End If
            End If
        ElseIf EsLineaSexo(arrLin(7)) Then
            If arrLin(8).IndexOf("<") > 0 Then
                If arrLin.GetUpperBound(0) = 10 Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

End Class
