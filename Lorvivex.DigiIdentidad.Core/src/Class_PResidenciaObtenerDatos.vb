''' <summary>
''' Fills the record given to the constructor from OCR lines of a foreign-resident permit. Every
''' method writes straight into that record, so a later call overwrites fields an earlier one set.
''' </summary>
Friend Class Class_PResidenciaObtenerDatos

    Private Property _DNI As ntnDocumentoIdentidad

    ''' <summary>
    ''' The argument is typed Object and converted on assignment, so anything that is not an
    ''' ntnDocumentoIdentidad fails here at run time.
    ''' </summary>
    Public Sub New(ByVal DNI As Object)
        _DNI = DNI
    End Sub

    Public Function ObtenerDatos_PResidenciaA(arrOCRLimp As String()) As Resultado
        Dim rt As New Resultado
        Dim s As String = ""
        rt.Codigo = EResultado.Correcto
        Dim bLeidoLoEspereado As Boolean = False
        Dim MotivoEstaEnMedio As Boolean = False
        Dim i As Integer = 0
        Dim NacionYResidência As New Collection
        Dim NombreBis As String = ""
        Dim lineaSinEspacio As String = ""
        Try
            _DNI.NombrePropioBis = arrOCRLimp(0)
            i = 1
            If EsCadenaBasuraConocida(arrOCRLimp(i)) Then
                i = 2
                GoTo CuandoEncuentreDomicilio
            End If

            If EsCadenaSoloLetras(arrOCRLimp(i)) AndAlso
               Diccionarios.Localidades.ObtenerCorreccion(arrOCRLimp(i)) = "" AndAlso
               arrOCRLimp(i + 1) <> "RESIDENCIA" Then

                _DNI.NombreApellidoSegundoBis = arrOCRLimp(i)
                i = 2
            End If
CuandoEncuentreDomicilio:

            While (i < (arrOCRLimp.GetUpperBound(0) - 3))
                s = Trim(arrOCRLimp(i))
                lineaSinEspacio = s.Replace(" ", "")

                ' Only the first line of at least 6 characters that is numeric once spaces are
                ' removed becomes the expiry date. A 6-character line also qualifies if it turns
                ' numeric after digit repair.
                If String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso s.Length >= 6 AndAlso (IsNumeric(lineaSinEspacio) OrElse
                                                                                           (s.Length = 6 And IsNumeric(ArreglarPosibleNumero(lineaSinEspacio)))) Then

                    _DNI.FechaCaducidad = SolucionarProblemadelCuatro(lineaSinEspacio)
                    _DNI.FechaCaducidad = DarFormatoFeccha(_DNI.FechaCaducidad, False)
                    ' bLeidoLoEspereado marks the line as used, and every later block checks it,
                    ' so each line fills at most one field.
                    bLeidoLoEspereado = True

                End If

                If bLeidoLoEspereado = False Then

                    ' Before the issue-reason line, the first letters-only line becomes either the
                    ' address or NombreBis. NombreBis keeps only the first such line.
                    If String.IsNullOrEmpty(NombreBis) AndAlso
                       EsCadenaSoloLetras(s) AndAlso
                       Not EsLineaMotivoExpedicion(s) AndAlso
                       Not MotivoEstaEnMedio Then

                        'Si es Domicilio continuamos con él y rellenamos los datos del DNI
                        If EsCadenaDomicilio(LimpiarSuciedadAlInicioDomicilioPermisoRes(s), True) AndAlso
                           String.IsNullOrEmpty(_DNI.Domicilio) Then
                            bLeidoLoEspereado = True
                            _DNI.Domicilio = LimpiarSuciedadAlInicioDomicilioPermisoRes(s)

                            'Compruebo que sea un domicilio incompleto y hay que extenderlo con la siguiente linea
                            If ((Not EsCadenaSoloLetras(arrOCRLimp(i + 1)) OrElse EsCadenaSoloLetrasConsonantes(arrOCRLimp(i + 1))) And
                           arrOCRLimp(i + 1).IndexOf("FECHA") < 0 And arrOCRLimp(i + 1).IndexOf("NIF") < 0) Then
                                _DNI.Domicilio = _DNI.Domicilio & " " & arrOCRLimp(i + 1)
                                i += 1
                            End If
                            ' From here on, letters-only lines go to locality and province instead
                            ' of address or NombreBis.
                            MotivoEstaEnMedio = True
                        Else
                            'Si no es domicilio la tomamos como relleno de nombre bis
                            NombreBis = s
                            bLeidoLoEspereado = True
                        End If
                    End If

                End If

                'Miramos si es una línea con el motivo de la expedición o a papel mojado
                If bLeidoLoEspereado = False AndAlso
               EsLineaMotivoExpedicion(s) AndAlso
               Not MotivoEstaEnMedio Then
                    bLeidoLoEspereado = True
                    MotivoEstaEnMedio = True

                    ' The line after the reason becomes the address when it is not letters-only.
                    ' It also does so when it is longer than 12 characters and no address was read
                    ' yet. A non-letters line replaces any address already stored.
                    If Not EsCadenaSoloLetras(arrOCRLimp(i + 1)) OrElse
                    (arrOCRLimp(i + 1).Length > 12 AndAlso String.IsNullOrEmpty(_DNI.Domicilio)) Then
                        ' acabamos de leer el motivo de la expedicion y hay Domicilio forzamos reconocimiento del Domicilio.

                        _DNI.Domicilio = LimpiarSuciedadAlInicioDomicilioPermisoRes(arrOCRLimp(i + 1))
                        ' Acabamos de leer el motivo de la expedicion y hay Domicilio forzamos reconocimiento del Domicilio.
                        ' (La primera línea del domicilio en el permiso está casi siempre defectuosa)
                        i += 1

                        'Compruebo que sea un domicilio incompleto y hay que extenderlo con la siguiente linea
                        If ((Not EsCadenaSoloLetras(arrOCRLimp(i + 1)) OrElse EsCadenaSoloLetrasConsonantes(arrOCRLimp(i + 1))) And
                       arrOCRLimp(i + 1).IndexOf("FECHA") < 0 And arrOCRLimp(i + 1).IndexOf("NIF") < 0) Then
                            _DNI.Domicilio = _DNI.Domicilio & " " & arrOCRLimp(i + 1)
                            i += 1
                        End If
                    End If
                End If

                ' Last chance for the address: any unused line that passes EsCadenaDomicilio while
                ' the address is empty. Unlike the block above, this one does not require letters
                ' only or that the reason line is still ahead.
                If Not bLeidoLoEspereado AndAlso
                   String.IsNullOrEmpty(_DNI.Domicilio) AndAlso
                   EsCadenaDomicilio(LimpiarSuciedadAlInicioDomicilioPermisoRes(s), True) Then

                    bLeidoLoEspereado = True
                    _DNI.Domicilio = LimpiarSuciedadAlInicioDomicilioPermisoRes(s)

                    'Compruebo que sea un domicilio incompleto y hay que extenderlo con la siguiente linea
                    If ((Not EsCadenaSoloLetras(arrOCRLimp(i + 1)) OrElse EsCadenaSoloLetrasConsonantes(arrOCRLimp(i + 1))) And
                    arrOCRLimp(i + 1).IndexOf("FECHA") < 0 And arrOCRLimp(i + 1).IndexOf("NIF") < 0) Then
                        _DNI.Domicilio = _DNI.Domicilio & " " & arrOCRLimp(i + 1)
                        i += 1
                    End If

                    MotivoEstaEnMedio = True

                End If


                'Si no es el Domicilio que es el dato más confuso lo buscamos con prioridad
                If Not bLeidoLoEspereado Then
                    ' Ya hemos pasado la linea del motivo de la expedición a Papel mojado asi que nos
                    ' queda la localidad y la provincia
                    If MotivoEstaEnMedio AndAlso
                   String.IsNullOrEmpty(_DNI.Localidad) AndAlso EsCadenaSoloLetras(s) Then

                        ' Grabo la Localidad y me salto a la siguiente linea
                        ' para buscar la provincia
                        _DNI.Localidad = QuitarAcentosLeidosOCR(s)
                        bLeidoLoEspereado = True

                    End If
                End If

                If Not bLeidoLoEspereado Then
                    ' Ya hemos pasado la linea del motivo de la expedición a Papel mojado asi que nos
                    ' queda la provincia
                    If MotivoEstaEnMedio AndAlso
                   String.IsNullOrEmpty(_DNI.Provincia) AndAlso EsCadenaSoloLetras(s) Then

                        _DNI.Provincia = QuitarAcentosLeidosOCR(s)
                        bLeidoLoEspereado = True

                    End If
                End If

                If Not bLeidoLoEspereado Then

                    ' Lines that fill no field are collected here.
                    NacionYResidência.Add(s)

                End If

                bLeidoLoEspereado = False
                i += 1
            End While

            ' The line at upper bound - 3 replaces the locality unless it is 3 characters or fewer
            ' and the loop already found a longer one. For example, "AB" does not replace
            ' "ALCALA". If OCR read the label "localidad", the value is taken two lines above, and
            ' only when empty.
            s = Trim(arrOCRLimp(arrOCRLimp.GetUpperBound(0) - 3))
            If s <> "localidad" Then
                If String.IsNullOrEmpty(_DNI.Localidad) OrElse s.Length > 3 OrElse _DNI.Localidad.Length <= 3 Then
                    _DNI.Localidad = s.Trim
                End If
            Else
                If String.IsNullOrEmpty(_DNI.Localidad) Then
                    ' Parece que ha leido la palabra .localidad. en la linea de la Localidad el numero de columnas es Correcto.
                    _DNI.Localidad = Trim(arrOCRLimp(arrOCRLimp.GetUpperBound(0) - 5))
                End If
            End If


            ' Same rule for the province, with the label fallback two lines above at upper bound -
            ' 4.
            s = Trim(arrOCRLimp(arrOCRLimp.GetUpperBound(0) - 2))
            If s <> "provincia" Then
                If String.IsNullOrEmpty(_DNI.Provincia) OrElse s.Length > 3 OrElse _DNI.Provincia.Length <= 3 Then
                    _DNI.Provincia = s.Trim
                End If
            Else
                If String.IsNullOrEmpty(_DNI.Provincia) Then
                    ' Parece que ha leido la palabra .provincia. en la linea de la Provincia el numero de columnas es Correcto.
                    _DNI.Provincia = Trim(arrOCRLimp(arrOCRLimp.GetUpperBound(0) - 4))
                End If
            End If


            s = Trim(arrOCRLimp(arrOCRLimp.GetUpperBound(0) - 1))
            If s.Length > 16 Then
                ' The issue date is everything from index 16, spaces removed. A 26-character line
                ' gives 10 characters.
                _DNI.FechaExpedicion = s.Substring(16, s.Length - 16).Trim
                _DNI.FechaExpedicion = _DNI.FechaExpedicion.Replace(" ", "")
            End If

            'Vamos a sacar el número de documento.
            s = Trim(arrOCRLimp(arrOCRLimp.GetUpperBound(0)))
            If s.Length > 4 Then
                ' The document number is the line after its first 4 characters. A 9-character
                ' result is repaired as letter, 7 digits, letter.
                _DNI.NumerDocumentoCaraA = s.Substring(4, s.Length - 4).Trim
                If _DNI.NumerDocumentoCaraA.Length = 9 Then
                    _DNI.NumerDocumentoCaraA = ArreglarPosibleLetras(_DNI.NumerDocumentoCaraA.Substring(0, 1)) &
                                           ArreglarPosibleNumero(_DNI.NumerDocumentoCaraA.Substring(1, 7)) &
                                           ArreglarPosibleLetras(_DNI.NumerDocumentoCaraA.Substring(8, 1))
                End If
            End If

            For Each s In NacionYResidência

            Next s

            ' NombreBis is used as the locality only when both passes left it empty, and it gets
            ' confidence 1.
            If String.IsNullOrEmpty(_DNI.Localidad) AndAlso
           Not String.IsNullOrEmpty(NombreBis) Then
                _DNI.Localidad = NombreBis
                _DNI.LocalidadConfianza = 1
            End If

        Catch ex As Exception

        End Try

        ' Codigo is always Correcto. An exception leaves the fields set so far and returns
        ' normally.
        Return rt
    End Function

    Public Function ObtenerDatos_PResidenciaB(arrOCRLimp As String()) As Resultado
        Dim rt As New Resultado
        Dim s As String = ""
        rt.Codigo = EResultado.Correcto
        Dim errorenObt As Integer = 0
        Dim PaisOptenidoMRZ As Boolean = False
        Dim SexoOptenidoMRZ As Boolean = False
        Dim i As Integer = 0
        Dim Ini As Integer = 0
        Dim NacionYResidência As New Collection
        Dim NombreBis As String = ""
        Dim decidireMRZ As Integer = 0
        Try

            If (arrOCRLimp(0).IndexOf("<") > 0) AndAlso (arrOCRLimp(1).IndexOf("<") > 0) Then
                ' El OCR esta leido en columnas
                ' Este es el formato MRZ segun el ICAO DOCUMENT 9303 de 2006 de la O.A.C.I.
                ' (20/11/2014)  El segundo formato de 30 caracteres es ya utilizado por
                '    El Documento Nacional de identidad Español.
                '   Las Líneas tienen la Siguiente distribución
                '              Linea 0   Digito de control No Documento, Letra Tipo Documento y Nacionalidad
                '              Linea 1   Solo usada por algunos NIE en formato MRZ de 30 caracteres
                '                     y los Etrangers de Belgica

                If Not AsignarPrimeraLineaICAO_PResidencia(arrOCRLimp(0)) Then    ' Compruebo que tenga el Numero de documento y la nacionalida certificados
                    errorenObt += 1
                End If

                If Not AsignarSegundaLineaICaODniB(arrOCRLimp(1)) Then
                    errorenObt += 1
                End If

                ' Asigno los Apellidos y los Nombres
                If Not AsignarTerceraLineaICaODniB(arrOCRLimp(2)) Then
                    errorenObt += 1
                End If

                If Not AsignarFecha_Lugar_CodPaisNac(arrOCRLimp(3)) Then
                    errorenObt += 1
                End If

                If Not AsignarPaisNac(arrOCRLimp(4)) Then
                    errorenObt += 1
                End If

                ' In the sex line, H becomes M and 4 becomes F.
                _DNI.SexoCaraB = arrOCRLimp(5).Replace("H", "M").Replace("4", "F")

                If _DNI.SexoCaraB = "" Then
                    errorenObt += 1
                End If

            Else
                Ini = arrOCRLimp.GetUpperBound(0)
                While Ini >= 0
                    s = Trim(arrOCRLimp(Ini))

                    ' Only the first line with "<" found from the bottom is parsed as MRZ. It is
                    ' tried as the name line, then as the dates line. If the one or two lines
                    ' above also hold "<", they are read as the other MRZ lines and Ini skips
                    ' them. decidireMRZ then records 2 or 3.
                    If (decidireMRZ = 0 And s.IndexOf("<") > 0) Then
                        ' Si estoy leyendo los datos en Filas
                        decidireMRZ = 1

                        ' PaisOptenidoMRZ doubles as "line used": while True, the sex and birth
                        ' steps skip this line.
                        PaisOptenidoMRZ = AsignarTerceraLineaICaODniB(s)    ' Asigno los Apellidos y los Nombres
                        If Not PaisOptenidoMRZ Then
                            PaisOptenidoMRZ = AsignarSegundaLineaICaODniB(s)

                            If Ini - 2 >= 0 _
                       AndAlso (arrOCRLimp(Ini - 1).IndexOf("<") > 0) Then
                                ' Si encuentra las tres líneas fuerte confianza, pues toda presenta un índice MRZ
                                AsignarTerceraLineaICaODniB(arrOCRLimp(Ini - 1))
                                If arrOCRLimp(Ini - 2).IndexOf("<") > 0 Then

                                    AsignarPrimeraLineaICAO_PResidencia(arrOCRLimp(Ini - 2))
                                    ' esta documentación viene en formato ICAO DOCUMENT 9303 de 2006 de la O.A.C.I
                                    Ini = Ini - 2
                                    decidireMRZ = 3
                                Else
                                    Ini = Ini - 1
                                    decidireMRZ = 2
                                End If
                            End If

                        Else
                            PaisOptenidoMRZ = True

                            If Ini - 2 >= 0 _
                               AndAlso (arrOCRLimp(Ini - 1).IndexOf("<") > 0) Then
                                ' Si encuentra las tres líneas fuerte confianza, pues toda presenta un índice MRZ
                                AsignarSegundaLineaICaODniB(arrOCRLimp(Ini - 1))
                                If arrOCRLimp(Ini - 2).IndexOf("<") > 0 Then
                                    ' esta documentación viene en formato ICAO DOCUMENT 9303 de 2006 de la O.A.C.I
                                    AsignarPrimeraLineaICAO_PResidencia(arrOCRLimp(Ini - 2))
                                    Ini = Ini - 2
                                    decidireMRZ = 3
                                Else
                                    Ini = Ini - 1
                                    decidireMRZ = 2
                                End If
                            End If

                        End If
                    End If

                    ' Compruebo si es la posición del sexo
                    If Not PaisOptenidoMRZ AndAlso
                       (ModExpresionesRegulares.EsLineaSexo(s) Or s = "X/IV") Then

                        SexoOptenidoMRZ = True
                        PaisOptenidoMRZ = True
                        If s = "X/IV" Then
                            _DNI.SexoCaraB = "VM"
                        Else
                            _DNI.SexoCaraB = s.Replace("H", "M").Replace("4", "F").Replace(" ", "")
                            If _DNI.SexoCaraB.Length > 2 Then
                                _DNI.SexoCaraB = Right(_DNI.SexoCaraB, 2)
                            End If

                        End If

                    End If

                    ' A line above index 1 that is neither MRZ nor sex is consumed without storing
                    ' anything until a sex line is found.
                    If Not PaisOptenidoMRZ And Not SexoOptenidoMRZ And (Ini > 1) Then
                        ' Si no encontró el Sexo ni el código de Pais MRZ en tres lineas Asumo que es el Domicilio
                        PaisOptenidoMRZ = True
                    End If

                    If Not PaisOptenidoMRZ AndAlso (SexoOptenidoMRZ Or Ini <= 1) Then
                        If Ini = 1 Then
                            ' Compruebo que si me queda únicamente la provincia y el pais existe en el penúltimo lugar
                            AsignarPaisNac(s)
                            AsignarFecha_Lugar_CodPaisNac(arrOCRLimp(0))
                            PaisOptenidoMRZ = True
                            Ini = 0
                        ElseIf Ini = 0 Then
                            'Si llego a este punto los que compruebo es que si me queda esta línea como lugar de nacimiento
                            If EsCadenaSoloLetras(s) Then
                                AsignarPaisNac(s)
                            Else
                                AsignarFecha_Lugar_CodPaisNac(s)
                            End If
                        Else  ' Si existe la Linea del Lugar y la línea de la Fecha de Nacimiento 
                            AsignarPaisNac(s)
                            AsignarFecha_Lugar_CodPaisNac(arrOCRLimp(Ini - 1))
                            PaisOptenidoMRZ = True
                            Ini = Ini - 1

                        End If
                    End If

                    PaisOptenidoMRZ = False
                    Ini -= 1

                End While
            End If

        Catch ex As Exception

        End Try

        Return rt
    End Function

    ''' <summary>
    ''' Stored only when a date is found. Same for the expiry helper below.
    ''' </summary>
    Private Function AsignarFechaNac_eDniCaraA(ByVal strcad As String) As Boolean
        Dim rt As Boolean = False
        Dim stFecha As String = ""
        stFecha = ModExpresionesRegulares.ObtenerFechas_eDniCarA(strcad)
        If stFecha <> "" Then
            _DNI.FechaNacimientoCaraA = stFecha
            rt = True

        End If
        Return rt
    End Function

    Private Function AsignarFechaCad_eDniCaraA(ByVal strcad As String) As Boolean '' Asigna la fecha de Caducidad en eDNI caraA
        Dim rt As Boolean = False
        Dim stFecha As String = ""
        stFecha = ModExpresionesRegulares.ObtenerFechas_eDniCarA(strcad)
        If stFecha <> "" Then
            _DNI.FechaCaducidad = stFecha
            rt = True

        End If
        Return rt
    End Function

    ''' <summary>
    ''' Lines of 3 characters or fewer are ignored. " I ", " 1 " and " ¡" are read as the " / "
    ''' between the parents' names. The return value is False on every path.
    ''' </summary>
    Private Function AsignarPadres_eDniB(ByVal STRCAD As String) As Boolean
        Dim rt As Boolean = False
        Dim strPadres As String = ""
        If STRCAD.Length <= 3 Then
            ' Si el OCR no me la capturado Nada no lo vamos a elegir 
            Return rt
        End If

        STRCAD = LimpiarTituloPadresSexoDniB(STRCAD)

        strPadres = STRCAD

        strPadres = strPadres.Replace(" I ", " / ")
        strPadres = strPadres.Replace(" 1 ", " / ")
        strPadres = strPadres.Replace(" ¡", " / ")

        _DNI.NombrePadres = QuitarAcentosLeidosOCR(strPadres)
        _DNI.NombrePadres = ArreglarSilabas(_DNI.NombrePadres)

        Return rt
    End Function

    ''' <summary>
    ''' Drops the last word, and drops the one before it when that is not letters-only. "MADRID 12
    ''' 34" gives "MADRID". The value is stored either way, and True means letters only.
    ''' </summary>
    Private Function AsignarProvinciaDniB(ByVal STRCAD As String) As Boolean
        Dim rt As Boolean = False
        Dim sProvinciaAcension As String = ""
        Dim ind As Integer = STRCAD.LastIndexOf(" ")
        If ind >= 0 Then
            sProvinciaAcension = STRCAD.Substring(0, ind).Trim
            ind = sProvinciaAcension.LastIndexOf(" ")
            If ind >= 0 Then
                If Not EsCadenaSoloLetras(sProvinciaAcension.Substring(ind, (sProvinciaAcension.Length - ind))) Then
                    sProvinciaAcension = STRCAD.Substring(0, ind + 1).Trim
                End If
            End If

        Else
            sProvinciaAcension = STRCAD.Trim
        End If

        If EsCadenaSoloLetras(sProvinciaAcension) Then

            rt = True
        End If

        _DNI.Provincia = ArreglarInicioLocyProvincia(sProvinciaAcension)
        Return rt
    End Function

    ''' <summary>
    ''' Fields are found by where the first "&lt;" sits once spaces are removed. In the ICAO layout
    ''' it is at 18: birth date 0-5, check digit 6, sex 7, expiry 8-13, check digit 14, nationality
    ''' 15-17, and the last character is the composite check digit. Other positions are read as OCR
    ''' having lost or gained characters. Only 18, 19 and 20 return True, and positions above 20
    ''' store nothing.
    ''' </summary>
    Private Function AsignarSegundaLineaICaODniB(ByVal STRCAD As String) As Boolean
        '   La segunda Ínea es Común en el ICAO Document 9303 y en la Reforma de de 2006
        '   Del DNI.
        '   Pasamos a sacar los siguientes datos en la Segunda Línea:
        '   Fecha de Nacimiento, DígitoControl2FecNac, Sexo, FechaCaducidad, digitoControl3FecCad
        '   y digitoControl4DigCon
        Dim rt As Boolean = False
        Dim ind As Integer = 0
        STRCAD = STRCAD.Replace(" ", "")
        ind = STRCAD.IndexOf("<")
        If ind = -1 Then
            Return rt
        End If

        Select Case ind
            Case 18
                _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                rt = True
            Case Is < 18
                ' At 17 one character is missing, so sex is cleared and expiry and nationality
                ' move one place left. At 16 the birth date lost two digits and only four are
                ' kept.
                If ind = 17 Then
                    _DNI.CodigoPaisOCRB = ArreglarPosibleLetras(STRCAD.Substring(ind - 3, 3))
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    _DNI.SexoOCRB = ""
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 6))
                    _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(13, 1))

                ElseIf ind = 16 Then
                    _DNI.CodigoPaisOCRB = ArreglarPosibleLetras(STRCAD.Substring(ind - 3, 3))
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 4))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(4, 1))
                    _DNI.SexoOCRB = STRCAD.Substring(5, 1)
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 6))
                    _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(12, 1))

                ElseIf ind >= 15 Then
                    _DNI.CodigoPaisOCRB = ArreglarPosibleLetras(STRCAD.Substring(ind + 1, 3))
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                    _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))

                ElseIf ind >= 8 Then

                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    _DNI.SexoOCRB = ArreglarPosibleLetras(STRCAD.Substring(7, 1))
                    If IsNumeric(_DNI.SexoOCRB) Then
                        _DNI.SexoOCRB = "M"
                    End If

                ElseIf ind >= 6 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))

                ElseIf ind = 2 Then
                    _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                    _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                    _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))

                End If

            Case Is <= 20
                ' At 20 the birth date is taken as 7 characters with two more before expiry. Sex
                ' is set to "M" without being read.
                If ind = 20 Then
                    _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                    _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                    _DNI.SexoOCRB = "M"
                    _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(10, 6))
                    _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(16, 1))
                    _DNI.CodigoPaisOCRB = STRCAD.Substring(17, 3)
                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                    rt = True
                    _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))

                ElseIf ind = 19 Then
                    ' At 19, two digits at 7-8 mean one extra character before expiry, and sex is
                    ' set to "M". A letter at 8 means the birth date gained a character and the
                    ' sex is at 8. Otherwise nothing is stored.
                    If IsNumeric(STRCAD.Substring(7, 2)) Then
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = "M"
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        rt = True

                    ElseIf Char.IsLetter(STRCAD.Chars(8)) Then
                        _DNI.FechaNacimientoOCRB = ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                        _DNI.digitoControl2FecNacOCRB = ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                        _DNI.SexoOCRB = STRCAD.Chars(8)
                        _DNI.FechaCaducidadOCRB = ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                        _DNI.digitoControl3FecCadOCRB = ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                        _DNI.digitoControl4DigConOCRB = ArreglarPosibleNumero(Right(STRCAD, 1))
                        rt = True

                    End If

                End If

        End Select

        Return rt
    End Function

    ''' <summary>
    ''' The name line is surnames, "&lt;&lt;", given names. Returns False for an empty line, a line
    ''' without "&lt;", or a misread sex.
    ''' </summary>
    Private Function AsignarTerceraLineaICaODniB(ByVal STRCAD As String) As Boolean
        '                   000000000000000000001
        ' posiciones del cc 012345678901234567890
        ' la fórmula es    LLLLLLLLLLLLLLLLLLLLLL NumDito000000d000dd00ddd0 LXXXXXXXXXXXXXX XXXXXXXXXXXXXXXXXXX
        ' donde            AC Num             S   Dia Mes Ani LPaisXLNac CZOfDocumentoI NombrAp...          ...Apellido1 
        Dim intSexo As Integer = 0
        Dim rt As Boolean = False
        Dim strNombres As String = ""
        Dim strAp As String = ""
        Dim ind As Integer = 0
        If String.IsNullOrEmpty(STRCAD) Then
            Return rt
        End If

        ' VB6.0 Vamos a buscar el indicador de fin de campo "Columnas"
        ' tiene que estar necesaria y obligatoriamente posicionado dentro de la 
        ' línea Vease docemto ICAO 9303 de 2006.
        ind = STRCAD.IndexOf("<")
        If ind = -1 Then
            ' si no existe el indicador de fin de columnas en esta línea no puedo realizar 
            ' ninguna extracción de datos
            Return rt
        End If

        ' Elimino los espacios daño generado por el OCR
        STRCAD = STRCAD.Replace(" ", "")
        ' A trailing "<" means the filler was reached, so the name is taken as complete.
        If STRCAD.EndsWith("<") Then
            _DNI.EstaNombreCompletoMRZ = True
        Else
            _DNI.EstaNombreCompletoMRZ = False
        End If

        ' Vamos a iniciar la extracción y validación de los datos
        ' Compruebo si esta documentación la ha sacado la Comunidad Rural
        ind = STRCAD.IndexOf("<<")
        ' VB6.0 Vamos a buscar el indicador de fin de Nombre (tiene que estar posicionado
        ' dentro de la segunda línea del MRZ
        If ind >= 0 Then
            ' El OCR esta leido en columnas
            strNombres = STRCAD.Substring(ind, STRCAD.Length - ind)
            strNombres = strNombres.Replace("<", " ").Trim
            _DNI.NombrePropioCaraOCRB = strNombres
            strAp = STRCAD.Substring(0, ind)

            ' Descomento el error producido cuando está confundiendo al SEXO "M" por un Nombre.
            If (_DNI.NombrePropioCaraOCRB.Length = 1 AndAlso IsNumeric(_DNI.NombrePropioCaraOCRB)) AndAlso
               Not EsCadenaSoloLetras(strAp) Then
                Return rt
            End If

            ' Vamos comprobando si tenemos 2 partes (apellidos y nombre) o 3 (y dos apellidos)
            Select Case strAp.Split("<").Length
                Case 2
                    '  Desmenuzamos los Apellidos y los Nombres

                    If EsArticulo(strAp.Split("<")(0)) Then
                        _DNI.NombreApellidoPrimeroOCRB = strAp.Split("<")(0) & " " & strAp.Split("<")(1)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = strAp.Split("<")(0)
                        _DNI.NombreApellidoSegundoOCRB = strAp.Split("<")(1)
                    End If

                    rt = True
                Case 3
                    'Establezco una distinción entre apellidos y nombre
                    '  Desmenuzamos los Apellidos y el Nombre
                    _DNI.NombreApellidoSegundoOCRB = strAp.Split("<")(2)
                    _DNI.NombreApellidoPrimeroOCRB = strAp.Split("<")(0)   '  añado los conectores  " "
                    ' los conectores se quitan de los nombres.
                    If EsArticulo(strAp.Split("<")(1)) Then
                        _DNI.NombreApellidoSegundoOCRB = strAp.Split("<")(1) & " " & strAp.Split("<")(2)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = strAp.Split("<")(0) & " " & strAp.Split("<")(1)

                        ' When the middle part is not an article, the first surname may really be
                        ' two, so confidence drops to 22.
                        If Not EsArticulo(strAp.Split("<")(0)) Then
                            ' Le voy a dar un grado de fiabilidad bajo ya que no sé cuál es el primer Apellido
                            _DNI.NombreApellidoPrimeroConfianza = 22
                        End If

                    End If
                    rt = True

                Case Is < 2
                    ' Desmenuzamos el primer Apellido.
                    _DNI.NombreApellidoPrimeroOCRB = strAp.Split("<")(0)
                    rt = True

                Case Is > 3
                    'Establezco una distinción entre apellidos y nombre
                    '  Desmenuzamos los Apellidos y el Nombre
                    _DNI.NombreApellidoSegundoOCRB = strAp.Split("<")(strAp.Split("<").GetUpperBound(0))
                    _DNI.NombreApellidoPrimeroOCRB = strAp.Split("<")(0)
                    For i = 1 To strAp.Split("<").GetUpperBound(0) - 1
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & strAp.Split("<")(i)
                    Next
                    rt = True
            End Select
        Else
            ' Without "<<", leading articles join the first surname up to and including the first
            ' non-article. The next part is the second surname and the rest is appended to it. For
            ' A<B<C<D<E with only B an article: first "A B C", second "D E".
            Dim arrlabesRuralDni As String() = STRCAD.Split("<")
            _DNI.NombreApellidoPrimeroOCRB = arrlabesRuralDni(0)
            ' El OCR esta leido en columnas
            ind = 0
            For i = 1 To arrlabesRuralDni.GetUpperBound(0)
                If ind = 0 Then
                    ' BUsco en los Apellidos si existe un conector Debemos concaternar el Primer y el Segundo Apellido
                    If EsArticulo(arrlabesRuralDni(i)) Then
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & arrlabesRuralDni(i)

                    Else
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & arrlabesRuralDni(i)
                        ind = 1
                    End If
                ElseIf ind = 1 Then
                    'Hemos Encontrado el Primer Apellido y Recojemos el Nombre
                    _DNI.NombreApellidoSegundoOCRB = arrlabesRuralDni(i)
                    rt = True
                    ind = 2
                Else
                    'No me caben en el primer Apellido más conectores
                    _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoSegundoOCRB & " " & arrlabesRuralDni(i)
                End If

            Next i

        End If

        If Not String.IsNullOrEmpty(_DNI.NombreApellidoSegundoOCRB) And
            Not String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroOCRB) Then
            ' longitud includes the space, so only a last word of up to 3 characters is tested.
            ' "PEREZ DE" moves "DE" to the front of the second surname. An article before it moves
            ' too.
            ind = _DNI.NombreApellidoPrimeroOCRB.LastIndexOf(" ")
            If ind > 0 Then
                Dim longitud As Integer = _DNI.NombreApellidoPrimeroOCRB.Length - ind
                If longitud <= 4 Then
                    Dim lineas = _DNI.NombreApellidoPrimeroOCRB.Split(" "c)
                    If ModExpresionesRegulares.EsArticulo(lineas(lineas.GetUpperBound(0))) Then
                        _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(ind, _DNI.NombreApellidoPrimeroOCRB.Length - ind).Trim & " " & _DNI.NombreApellidoSegundoOCRB

                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, ind).Trim

                        '  Evitamos la extracción del primer Aapellido si ésta está contatemaneteacento
                        ' con el artículo DE
                        If lineas.Length >= 3 Then
                            If ModExpresionesRegulares.EsArticulo(lineas(lineas.GetUpperBound(0) - 1)) Then

                                _DNI.NombreApellidoSegundoOCRB = lineas(lineas.GetUpperBound(0) - 1) & " " & _DNI.NombreApellidoSegundoOCRB
                                _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, _DNI.NombreApellidoPrimeroOCRB.Length - lineas(lineas.GetUpperBound(0) - 1).Length)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' The cleanup runs on every path that gets past the early returns.
        _DNI.NombrePropioCaraOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombrePropioCaraOCRB)
        _DNI.NombreApellidoPrimeroOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoPrimeroOCRB)
        _DNI.NombreApellidoSegundoOCRB = ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoSegundoOCRB)

        Return rt


    End Function

    ''' <summary>
    ''' Accents are fixed before syllables, and street codes last on the trimmed text.
    ''' </summary>
    Public Sub AsignarDomicio(ByVal scad As String)
        _DNI.Domicilio = QuitarAcentosLeidosOCR(scad)
        _DNI.Domicilio = ArreglarSilabas(_DNI.Domicilio).Trim
        ' Comprobamos si es un código de Vía
        _DNI.Domicilio = ArreglarCodigoVias(_DNI.Domicilio)
    End Sub

    Public Function EsCaraBLeidaenColumnas(ByVal arrLin() As String) As Boolean

        ' Es n DNI de España de caraBLeído en columnas
        If arrLin.GetUpperBound(0) = 10 AndAlso ModExpresionesRegulares.EsLineaSexo(arrLin(6)) AndAlso
            arrLin(8).IndexOf("<") > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' After removing spaces and "&lt;", the last 10 characters are check digit, 8 digits, letter.
    ''' More than 10 characters are needed.
    ''' </summary>
    Private Function AsignarPrimeraLineaICAO_eDni(ByVal STRCAD As String) As Boolean
        ' Asigno el número de Documento y el digito de Control
        Dim rt As Boolean = False
        Dim strAsumido As String = ""

        strAsumido = STRCAD.Replace(" ", "")
        strAsumido = strAsumido.Replace("<", "")

        If strAsumido.Length > 10 Then
            strAsumido = Right(strAsumido, 10)
            _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(Left(strAsumido, 1))
            _DNI.NumerDocumentoOCRB = ArreglarPosibleNumero(strAsumido.Substring(1, 8)) & ArreglarPosibleLetras(strAsumido.Substring(9, 1))
            rt = True
        End If


        Return rt

    End Function

    ''' <summary>
    ''' Needs more than 3 characters, and the first three must not be numeric. The last 3 are the
    ''' country code and the rest is the nation name, untrimmed.
    ''' </summary>
    Private Function AsignarPaisNac(ByVal strcad As String) As Boolean
        Dim rt As Boolean = False

        If strcad.Length > 3 AndAlso Not IsNumeric(strcad.Substring(0, 3)) Then
            _DNI.CodigoPaisCaraA = Right(strcad, 3)
            _DNI.CodigoPaisCaraA = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(_DNI.CodigoPaisCaraA))

            _DNI.Nacion = strcad.Substring(0, strcad.Length - 3)
            _DNI.Nacion = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(_DNI.Nacion))
            rt = True
        End If


        Return rt

    End Function

    ''' <summary>
    ''' The date ends at the first space at index 5 or later. If there is none, the first space
    ''' after index 0 is used, and with no space it returns False. Only a prefix of 5 to 9
    ''' characters is used. For example, "901231 ABCDEFXYZ" gives date "901231", place "ABCDEF" and
    ''' province code "XYZ".
    ''' </summary>
    Private Function AsignarFecha_Lugar_CodPaisNac(ByVal strcad As String) As Boolean
        '       Identificador    LLLLLLLLLLLLLLLLLLLLLL NumDito000000d000dd00ddd0 LXXXXXXXXXXXXXX XXXXXXXXXXXXXXXXXXX
        '       Indice           0123015678901234567890123567890123456789012345678901234567890123456789012345678901234
        '       No inicio        66666666666677777777778888888888888999999999999999999999999999999999999999999999999999
        '       Identifica       LetrasTipoDocumentoyPaisxLNac C<Pais Num Docum. ComplDNI S Fech NacXFechCaducSoporte
        Dim rt As Boolean = False
        Dim strFecha As String = ""
        Dim Lugar As String = ""
        Dim ind As Integer = 0


        strcad = strcad.Trim
        If strcad.Length > 5 Then

            ' Pasamos el indice al primer Espacio en Blanco
            ind = 0
            While Not (ind >= 5 Or ind = -1)
                ind = strcad.IndexOf(" ", ind + 1)
            End While
            If ind = -1 Then
                ind = strcad.IndexOf(" ", 1)
            End If
            If ind = -1 Then
                Return False    ' Salimos con Return False porque no he encontrado ningún espacio que nos vaya sirivendo de 
                ' de referencia para la lectura del strCAD que está muy mal optenido y para enriqueserlo
            End If


            strFecha = strcad.Substring(0, ind)

            If strFecha.Length < 5 Or strFecha.Length > 9 Then
            Else

                'VB6.0 Vamos a Finalizar buscando la Fecha de Nacimiento (formato AÑOMESDIA)
                If strFecha.Replace(" ", "").Length > 7 Then
                    ' Si el tamaño total de la cadena es mayor a 7 es que el oCR le ha metido la letra X
                    '   x para asignarsela a esta si no se lee nada
                    Dim arrSisst() As String = Split(strFecha, " ")
                    For Each si In arrSisst
                        If si.Length = 6 Then
                            strFecha = si
                            Exit For
                        End If
                    Next si

                    If strFecha.Length <> 6 Then
                        strFecha = strFecha.Replace(" ", "") ' eliminamos los espacios en blanco
                    End If
                Else
                    ' el tamaño total de la cadena es menor o igual a 7 son dos palabras diferentes y separadas una larga y una pequeña.
                    strFecha = strFecha.Replace(" ", "") ' eliminamos los espacios en blanco
                End If


                ' If the prefix is not numeric without "X" after digit repair, the whole line is
                ' place plus a 3-character province code and no date is stored.
                If Not IsNumeric(ArreglarPosibleNumero(strFecha.Replace("X", ""))) Then
                    _DNI.ProvinciaNacimiento = Right(strcad, 3)
                    _DNI.ProvinciaNacimiento = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(_DNI.ProvinciaNacimiento))
                    _DNI.LugarNacimiento = ArreglarPosibleLetras(strcad.Substring(0, strcad.Length - 3))
                    _DNI.LugarNacimiento = QuitarAcentosLeidosOCR(_DNI.LugarNacimiento)
                    rt = True
                Else
                    _DNI.FechaNacimientoCaraA = ArreglarPosibleNumero(strFecha)
                    _DNI.ProvinciaNacimiento = Right(strcad, 3)
                    _DNI.ProvinciaNacimiento = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(_DNI.ProvinciaNacimiento))
                    _DNI.LugarNacimiento = strcad.Substring(ind + 1, strcad.Length - ind - 1)
                    ' True only when the text after the date is longer than the 3-character code.
                    If _DNI.LugarNacimiento.Length > 3 Then
                        _DNI.LugarNacimiento = _DNI.LugarNacimiento.Substring(0, _DNI.LugarNacimiento.Length - 3).Trim
                        _DNI.LugarNacimiento = QuitarAcentosLeidosOCR(ArreglarPosibleLetras(_DNI.LugarNacimiento))
                        rt = True
                    End If

                End If

            End If
        End If


        Return rt
    End Function

    Private Function AsignarPrimeraLineaICAO_PResidencia(ByVal STRCAD As String) As Boolean
        Dim rt As Boolean = False
        Dim STCAD_aux As String = ""
        Dim i As Integer = 0
        Dim j As Integer = 0
        ' Eliminamos espacios para adecuarlo al formato
        STRCAD = STRCAD.Replace(" ", "")
        If String.IsNullOrEmpty(STRCAD) Then
            Return rt
        End If

        STCAD_aux = STRCAD
        If STCAD_aux.Length > 2 Then
            _DNI.LetrasTipoDocumentoMRZ = ArreglarPosibleLetras(STCAD_aux.Substring(0, 2))
        End If

        ' The first "<" must not be at position 0. The character before it is the check digit, and
        ' the document number runs up to the next "<". Without a second "<" the method returns
        ' before the support number is set.
        i = STCAD_aux.IndexOf("<")       ' Para extraer el número de Documento y la Nacionalidad
        If i <= 0 Then
            Return False
        End If

        ' En la primera Línea siempre está esta parta de la cadena que nos sirbe de referencia para poder ir extrayendo
        ' el resto de los datos.
        If i < STCAD_aux.Length Then

            j = STCAD_aux.IndexOf("<", i + 1)           '   buscamos el segundo elemento de la cadena 
            'Los DNI-e de los Estranjeros de la Uniun Europea no tienen el identificador cross
            If j <= 0 Then
                Return False
            End If


            ' Tengo extraer y validar los datos por su posición en la línea
            _DNI.DigitoControl1NumDocOCRB = ArreglarPosibleNumero(STCAD_aux.Substring(i - 1, 1))
            STCAD_aux = STCAD_aux.Substring(i + 1, j - i - 1)       ' Cojo el número de Documento
            ' A 9-character number is rebuilt as letter, 7 digits, letter. A leading "0" or "O" is
            ' kept as "0" rather than passed through the letter repair.
            If STCAD_aux.Length = 9 Then
                ' Si en el Número de Documento Encuentra el carácter 0 cero lo confundo con la letra O
                If STCAD_aux(0) = "0" Or STCAD_aux(0) = "O" Then
                    _DNI.NumerDocumentoOCRB = "0" &
                                    ArreglarPosibleNumero(STCAD_aux.Substring(1, 7)) &
                                    ArreglarPosibleLetras(STCAD_aux.Substring(8, 1))
                Else
                    _DNI.NumerDocumentoOCRB = ArreglarPosibleLetras(STCAD_aux.Substring(0, 1)) &
                                    ArreglarPosibleNumero(STCAD_aux.Substring(1, 7)) &
                                    ArreglarPosibleLetras(STCAD_aux.Substring(8, 1))
                End If
                rt = True
            Else
                _DNI.NumerDocumentoOCRB = STCAD_aux
            End If

        End If


        ' terminamos de asignar el Número de Soporte
        If STRCAD.Length > 15 Then
            If STRCAD.Length <> 30 Then
                If i > 10 Then
                    If i = 16 Then
                        _DNI.NumeroSoporte = STRCAD.Substring(i - 11, 9) ' Suelen venir así el Numero de soporte
                    Else
                        _DNI.NumeroSoporte = STRCAD.Substring(i - 10, 9) ' Suelen venir así el Numero de soporte
                    End If
                Else
                    _DNI.NumeroSoporte = STRCAD.Substring(5, 9) ' Suelen venir así el Numero de soporte
                End If
            Else
                _DNI.NumeroSoporte = STRCAD.Substring(5, 9) ' Suelen venir así el Numero de soporte
            End If
        End If


        Return rt
    End Function
#Region "Funciones para Obtener los datos de la Caducidad"

    ''' <summary>
    ''' Only the first line is read. Nothing, or an empty first line, returns Correcto with no field
    ''' set.
    ''' </summary>
    Public Function ObtenerFechaLugarNacimiento(ByVal arrOCRLimp As String()) As Resultado
        Dim rt As New Resultado
        Try
            Dim s As String = ""
            rt.Codigo = EResultado.Correcto
            If IsNothing(arrOCRLimp) Then Return rt

            s = Trim(arrOCRLimp(0))
            If String.IsNullOrEmpty(s) Then Return rt

            If EsCadenaSoloLetras(s) Then
                AsignarPaisNac(s)
            Else
                AsignarFecha_Lugar_CodPaisNac(s)
            End If
        Catch ex As Exception

        End Try
        Return rt

    End Function

#End Region

End Class
