' Turns the cleaned OCR lines of a document face into names, birth date and place, issue and
' expiry dates and a document number, writing every value into the obmezaDocumentoIdentidad given
' to the constructor. Each ObtenerDatos_* reader moves an index through the lines: it may skip a
' noisy first line, takes the surname and given-name lines, then hands each remaining line to
' private Asignar* helpers chosen by which date fields on the object are still empty. The
' ObtenerNumero_* methods and the footer reader fill the number, and the footer reader also sets a
' field that the foreign birth helper reads, so calling order matters. The public methods return a
' Resultado whose Codigo is always Correcto.
Imports Lorvivex.DigiIdentidad.DeteccionTipos

''' <summary>
''' Esta clases se usa para obtener datos del carne de conducir del Español Antiguo así como el Forfecitado.
''' </summary>
''' <remarks>
''' </remarks>
Friend Class ClassPConducir_ObtenerDatos

#Region "Properies"
    ''' <summary>
    ''' Every method writes its results into this object instead of returning them. The loops read
    ''' its date fields back to decide which helper gets a line, so values left by an earlier call
    ''' change how later lines are routed.
    ''' </summary>
    Private Property _DNI() As obmezaDocumentoIdentidad
#End Region

#Region "Métodos"

#Region "Constructor"
    ''' <summary>
    ''' Assignment converts the argument to obmezaDocumentoIdentidad, so any other type throws
    ''' here.
    ''' </summary>
    Public Sub New(ByVal DNI As Object)
        _DNI = DNI
    End Sub
#End Region

#Region "Español Antiguo y forfecitado"

    Public Function ObtenerDatos_PConducirA(ByVal arrOCRLimp() As String) As Resultado
        Dim Rst As New Resultado
        Dim strLinea As String = ""

        Rst.Codigo = EResultado.Correcto 'es obligatorio no retornar un error
        Dim DatoAsignado As Boolean = False
        Dim i As Integer = 0
        Dim ListaNombres As New Collection

        Try

            '2 Tratar 1ºlinea (Apellidos, Nombre)

            If (arrOCRLimp(0).Length <= 3 AndAlso (EsCadenaSoloLetrasConsonantes(arrOCRLimp(0)) OrElse (Not EsCadenaSoloLetrasNombresValidos(arrOCRLimp(0)))) OrElse
                    arrOCRLimp(0).Length <= 3 AndAlso arrOCRLimp.Length >= 7) OrElse (arrOCRLimp(0).Length >= 25 AndAlso arrOCRLimp.Length = 5 AndAlso EsCadenaSoloLetras(arrOCRLimp(3))) OrElse (arrOCRLimp(0).Length <= 2 AndAlso arrOCRLimp.Length >= 5) OrElse (arrOCRLimp(0) = "F0N" OrElse arrOCRLimp(0) = "FUN" OrElse arrOCRLimp(0) = "50HU" OrElse arrOCRLimp(0) = "PUN" OrElse arrOCRLimp(0) = "POO" OrElse arrOCRLimp(0) = "1BDU" OrElse arrOCRLimp(0) = "IPP" OrElse arrOCRLimp(0) = "P00" OrElse arrOCRLimp(0) = "1XD" OrElse arrOCRLimp(0) = "FON" OrElse arrOCRLimp(0) = "LON" OrElse arrOCRLimp(0) = "AAN" OrElse arrOCRLimp(0) = "PU" OrElse EsCadenaSoloNumeros(arrOCRLimp(0))) Then
                i = 1
            End If
            ' The first surname is line i after ArreglarInicioNombres; the cursor then moves to
            ' the next line.
            _DNI.NombreApellidoPrimeroBis = ArreglarInicioNombres(arrOCRLimp(i))

            '3 Tratar 2ºlinea(alguna Ñ o si parece hebreo)
            i = i + 1
            ' Line i becomes the second surname, with line i + 1 as the given name, when any
            ' alternative holds. These are: both lines letters only on more than four lines; a
            ' six-line scan whose line i is letters only and does not start with "2"; more than
            ' five lines with line i letters only and not starting with "2"; or a five-line scan
            ' whose line i does not start with "2" and whose next line is letters only or starts
            ' with "2 ". The first alternative reads line i + 1 before its length check, so that
            ' line must exist.
            If (EsCadenaSoloLetras(ArreglarInicioNombres(ArreglarPosibleLetras(arrOCRLimp(i)))) AndAlso EsCadenaSoloLetras(ArreglarInicioNombres(arrOCRLimp(i + 1))) AndAlso arrOCRLimp.Length > 4) OrElse
                (arrOCRLimp.Length = 6 AndAlso Not arrOCRLimp(i).StartsWith("2") AndAlso EsCadenaSoloLetras(ArreglarInicioNombres(ArreglarPosibleLetras(arrOCRLimp(i))))) OrElse
                (arrOCRLimp.Length > 5 AndAlso Not arrOCRLimp(i).StartsWith("2") AndAlso EsCadenaSoloLetras(ArreglarInicioNombres(arrOCRLimp(i)))) OrElse
                (arrOCRLimp.Length = 5 AndAlso Not arrOCRLimp(i).StartsWith("2") AndAlso (EsCadenaSoloLetras(ArreglarInicioNombres(arrOCRLimp(i + 1))) OrElse arrOCRLimp(i + 1).StartsWith("2 "))) Then
                ' Stored as read. Only the given name goes through ArreglarInicioNombres here, and
                ' both go through ArreglarNombresyApellidosCaraA after the loop.
                _DNI.NombreApellidoSegundoBis = arrOCRLimp(i)
                i = i + 1
                _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i))
                i = i + 1
            ElseIf EsCadenaSoloLetras(ArreglarInicioNombres(arrOCRLimp(i + 1))) Then
                ' Line i fails every second-surname test but line i + 1 is letters only, so line i
                ' is skipped, line i + 1 becomes the given name, and the cursor jumps two lines.
                _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i + 1))
                ' Cleared explicitly because the object is shared; without this, a second surname
                ' set by an earlier call would survive.
                _DNI.NombreApellidoSegundoBis = Nothing
                i = i + 2
            Else
                ' Neither line looks like a name, so line i is taken as the given name anyway and
                ' no line is skipped.
                _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i))
                _DNI.NombreApellidoSegundoBis = Nothing
                i = i + 1
            End If


            '4 Tratar 3ºlinea (Fecha, Provincia, Fecha de expedicion, Fecha Caducidad... )

            While (i <= arrOCRLimp.GetUpperBound(0))
                ' Each remaining line is trimmed and offered to at most one helper. The first line
                ' longer than six characters goes to the birth date and place helper, and later
                ' ones go to the issue and expiry helper while FechaCaducidad is empty. Lines of
                ' six or fewer characters are passed over. If the birth helper sets no
                ' FechaNacimiento, the field stays empty, so the next long line is again read as
                ' birth data.
                strLinea = Trim(arrOCRLimp(i))

                'Tengo fecha y provincia
                If String.IsNullOrEmpty(_DNI.FechaNacimiento) AndAlso strLinea.Length > 6 Then
                    AsignarFecYPiasNac_PConducir(strLinea)
                    DatoAsignado = True
                End If

                'Tengo fecha expedicion y caducidad
                If String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso strLinea.Length > 6 AndAlso Not DatoAsignado Then
                    AsignarFecExpyCad_PConducir(strLinea)
                    DatoAsignado = True
                End If


                If Not DatoAsignado Then
                    ListaNombres.Add(strLinea)
                End If

                ' Reset on each line so that one assignment does not block routing of the next
                ' line.
                DatoAsignado = False
                i = i + 1
            End While

            'arreglo los numeros Carlos deberia ser (C4rl0s)
            _DNI.NombrePropioBis = ArreglarNombresyApellidosCaraA(_DNI.NombrePropioBis)
            ' The names are cleaned only after the loop, so routing works on the raw values.
            ' NombreApellidoSegundoBis may be Nothing at this point.
            _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosCaraA(_DNI.NombreApellidoPrimeroBis)
            _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosCaraA(_DNI.NombreApellidoSegundoBis)

            ' Runs only when there is an issue date. If the expiry is empty or its formatted form
            ' fails IsDate, the formatted issue date is parsed with DateTime.TryParse. DateDiff in
            ' days from that date to today is negative only for a date after today; ten days ahead
            ' gives -10, and then the value moves to FechaCaducidad and the issue date is cleared.
            ' A value that does not parse stays where it is.
            If Not String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
                Dim fechaCaducidadVariable As String = ""
                If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) Then fechaCaducidadVariable = DarFormatoFeccha(_DNI.FechaCaducidad, True)
                If fechaCaducidadVariable = "" OrElse Not IsDate(fechaCaducidadVariable) Then

                    fechaCaducidadVariable = DarFormatoFeccha(_DNI.FechaExpedicion, True)

                    'verificamos si la fecha de validez es mayor a la de hoy o sea que no este vencido el documento. Si esta vencido creemos entonces que la fehca de expedicion la metimos por error en vez de la fecha de validez.
                    Dim fechaExp As DateTime
                    Dim presult = DateTime.TryParse(fechaCaducidadVariable, fechaExp)
                    If presult AndAlso DateDiff(DateInterval.Day, fechaExp, Date.Today) < 0 Then
                        _DNI.FechaCaducidad = _DNI.FechaExpedicion
                        _DNI.FechaExpedicion = ""
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        Return Rst
    End Function

    ''' <summary>
    ''' Splits a birth line on spaces and uses the token count to decide which tokens are the date
    ''' and which the place. It returns False only for empty input; every other path ends at True
    ''' whether or not a field was set. Afterwards the place goes through ArreglarPosibleLetras, and
    ''' the date through ArreglarPosibleNumero, DarFormatoFeccha and ValidarFechaNacPorAño.
    ''' </summary>
    Private Function AsignarFecYPiasNac_PConducir(ByVal strcad As String) As Boolean
        Dim Rst As Boolean = False
        Dim arrCadDatos() As String = Nothing

        If String.IsNullOrEmpty(strcad) Then Return Rst

        ' A single-space split produces empty entries for runs of spaces; the token counts below
        ' are taken after LimpiarLineasNulasArray.
        arrCadDatos = strcad.Split(New Char() {" "c})
        arrCadDatos = LimpiarLineasNulasArray(arrCadDatos)

        ' With one token, digits make the date and letters make the place. A mixed token longer
        ' than eight characters is cut so its last eight characters are the place; twelve
        ' characters give a four-character date and an eight-character place. A mixed token of
        ' eight or fewer characters sets nothing.
        If arrCadDatos.Length = 1 Then
            Rst = False

            'si es una fecha
            If IsNumeric(arrCadDatos(0)) Then
                Me._DNI.FechaNacimiento = arrCadDatos(0).Trim
            ElseIf EsCadenaSoloLetras(arrCadDatos(0)) Then
                Me._DNI.ProvinciaNacimiento = arrCadDatos(0)
            Else
                If arrCadDatos(0).Length > 8 Then
                    Me._DNI.FechaNacimiento = arrCadDatos(0).Substring(0, arrCadDatos(0).Length - 8)
                    Me._DNI.ProvinciaNacimiento = arrCadDatos(0).Substring(arrCadDatos(0).Length - 8, 8)
                End If
            End If

        ElseIf arrCadDatos.Length = 2 Then

            ' With two tokens, the first is the date, cut to its last eight characters (a
            ' ten-character token loses its first two), and the second is the place.
            Me._DNI.ProvinciaNacimiento = arrCadDatos(1).Trim
            Me._DNI.FechaNacimiento = arrCadDatos(0).Trim
            If Me._DNI.FechaNacimiento.Length > 8 Then Me._DNI.FechaNacimiento = Me._DNI.FechaNacimiento.Substring(Me._DNI.FechaNacimiento.Length - 8, 8)


        ElseIf arrCadDatos.Length = 3 Then

            ' For three tokens ending in a digits-only token and a letters-only token, the last
            ' token is the place. A second token shorter than eight characters is taken as the
            ' tail of a date split by a space, so tokens one and two are joined. Any other three
            ' tokens are read as a date followed by a two-word place.
            If EsCadenaSoloLetras(arrCadDatos(2)) AndAlso EsCadenaSoloNumeros(arrCadDatos(1)) Then

                Me._DNI.ProvinciaNacimiento = arrCadDatos(2).Trim
                If arrCadDatos(1).Trim.Length < 8 Then
                    Me._DNI.FechaNacimiento = arrCadDatos(0).Trim & arrCadDatos(1).Trim
                Else
                    Me._DNI.FechaNacimiento = arrCadDatos(1).Trim
                End If

            Else
                Me._DNI.FechaNacimiento = arrCadDatos(0).Trim
                Me._DNI.ProvinciaNacimiento = arrCadDatos(1).Trim & " " & arrCadDatos(2).Trim
            End If

        ElseIf arrCadDatos.Length = 4 AndAlso EsCadenaSoloLetras(arrCadDatos(3)) AndAlso EsCadenaSoloNumeros(arrCadDatos(2)) Then

            ' With four tokens whose third is digits only and fourth letters only, the first three
            ' are joined as one date.
            Me._DNI.ProvinciaNacimiento = arrCadDatos(3).Trim
            Me._DNI.FechaNacimiento = arrCadDatos(0).Trim & arrCadDatos(1).Trim & arrCadDatos(2).Trim

        Else
            'los ultimos 9 numeros corresponde a la fecha. Desde el primer caracter hasta la fecha corresponde a los años. Palabras con una Ñ pueden salir separadas. Ejemplo: Viña del Mar
            'Fijamos si los primeros caracteres son numeros corresponden a los años
            Dim i As Integer
            ' Reached for four tokens that fail the test above and for five or more tokens.
            Dim strProv As String = ""
            Dim strFec As String = ""

            ' When the fourth token is letters only, tokens are walked backwards and prepended to
            ' the place until a digits-only token is met; that token and all before it are joined
            ' in order as the date. Tokens 12, 34, 5678, A, B give place "A B" and date
            ' "12345678". With no digits-only token the walk ends on token 0, which alone becomes
            ' the date.
            If EsCadenaSoloLetras(arrCadDatos(3)) Then

                For i = arrCadDatos.GetUpperBound(0) To 0 Step -1
                    'Si es el primero es fecha
                    If i = 0 Then
                        strFec = arrCadDatos(i)
                    Else
                        'Detecta a la Fecha
                        If EsCadenaSoloNumeros(arrCadDatos(i)) Then Exit For

                        'Si llega hasta aca debe ser la provincia
                        strProv = arrCadDatos(i) & " " & strProv
                    End If
                Next
                ' i is above 0 only when the backward walk stopped on a digits-only token; after a
                ' full walk the For leaves i at -1.
                If i > 0 Then
                    'ahora armo la fecha
                    For x As Integer = i To 0 Step -1
                        strFec = arrCadDatos(x) & strFec
                    Next
                End If
            Else 'esta así: 01/88/20 GALICIA 

                ' Otherwise the place comes first. Tokens before the first token that IsNumeric
                ' accepts form the place, and that token through the last are joined as the date;
                ' tokens A, B, 12, 3456 give place "A B" and date "123456". With no numeric token,
                ' the last token alone is the date.
                For i = 0 To arrCadDatos.GetUpperBound(0)
                    'Si es el ultimo es fecha
                    If i = arrCadDatos.GetUpperBound(0) Then
                        strFec = arrCadDatos(i)
                    Else
                        'Detecta a la Fecha
                        If IsNumeric(arrCadDatos(i)) Then Exit For

                        'Si llega hasta aca debe ser la provincia
                        strProv = strProv & " " & arrCadDatos(i)
                    End If
                Next
                ' After a full walk the For leaves i one past the upper bound, so this joining
                ' runs only after an Exit For.
                If i < arrCadDatos.GetUpperBound(0) Then
                    'ahora armo la fecha
                    For x As Integer = i To arrCadDatos.GetUpperBound(0)
                        strFec = strFec & arrCadDatos(x)
                    Next
                End If
            End If
            Me._DNI.ProvinciaNacimiento = strProv.Trim
            Me._DNI.FechaNacimiento = strFec.Trim

        End If

        ' The fix-ups run in this order: ArreglarPosibleNumero cleans the date before
        ' DarFormatoFeccha, then "/4" is replaced by "/1" on the formatted string, and
        ' ValidarFechaNacPorAño receives the final value.
        If Not String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) Then _DNI.ProvinciaNacimiento = ArreglarPosibleLetras(_DNI.ProvinciaNacimiento)
        If Not String.IsNullOrEmpty(_DNI.FechaNacimiento) Then
            _DNI.FechaNacimiento = ArreglarPosibleNumero(_DNI.FechaNacimiento)
            _DNI.FechaNacimiento = ModFuncionesCadenas.DarFormatoFeccha(Me._DNI.FechaNacimiento, True)
            _DNI.FechaNacimiento = _DNI.FechaNacimiento.Replace("/4", "/1")
            _DNI.FechaNacimiento = ValidarFechaNacPorAño(Me._DNI.FechaNacimiento)

        End If
        Rst = True
        Return Rst
    End Function

    ''' <summary>
    ''' Splits an issue and expiry line on spaces. One token sets nothing, so FechaCaducidad stays
    ''' empty and the caller offers the next long line here again. Two or three tokens give issue
    ''' then expiry, each cut to its last eight characters, and a third token is ignored. Four
    ''' tokens use the pair chosen below. Five or more use numeric tokens longer than two
    ''' characters.
    ''' </summary>
    Private Function AsignarFecExpyCad_PConducir(ByVal strcad As String) As Boolean
        'Asigna el documento y la fecha de expedicion y caducidad
        Dim Rst As Boolean = False
        Dim arrCadDatos() As String = Nothing

        If String.IsNullOrEmpty(strcad) Then Return Rst

        arrCadDatos = strcad.Split(New Char() {" "c})
        arrCadDatos = LimpiarLineasNulasArray(arrCadDatos)

        If arrCadDatos.Length = 1 Then
            Rst = False
        ElseIf arrCadDatos.Length = 2 Or arrCadDatos.Length = 3 Then
            _DNI.FechaExpedicion = arrCadDatos(0).Trim
            If _DNI.FechaExpedicion.Length > 8 Then _DNI.FechaExpedicion = _DNI.FechaExpedicion.Substring(_DNI.FechaExpedicion.Length - 8, 8)
            _DNI.FechaCaducidad = arrCadDatos(1).Trim
            If _DNI.FechaCaducidad.Length > 8 Then _DNI.FechaCaducidad = _DNI.FechaCaducidad.Substring(_DNI.FechaCaducidad.Length - 8, 8)
        ElseIf arrCadDatos.Length = 4 Then

            'Asigna fec expedicion y caducidad
            Dim i As Integer = 1
            'por alguna rason en una prueba la linea 4 inicialo con un caracter incorrecto pero 25/08/2026 esta bien en la primera linea

            If IsNumeric(arrCadDatos(0)) AndAlso arrCadDatos(0).Length >= 8 AndAlso arrCadDatos(2).Length < 8 Then i = 0

            ' The pair starts at token 1 unless token 0 is numeric with eight or more characters
            ' and token 2 is shorter than eight. Tokens 12345678, 87654321, x, y use tokens 0 and
            ' 1.
            _DNI.FechaExpedicion = arrCadDatos(i).Trim
            If _DNI.FechaExpedicion.Length > 8 Then _DNI.FechaExpedicion = _DNI.FechaExpedicion.Substring(_DNI.FechaExpedicion.Length - 8, 8)
            _DNI.FechaCaducidad = arrCadDatos(i + 1).Trim
            If _DNI.FechaCaducidad.Length > 8 Then _DNI.FechaCaducidad = _DNI.FechaCaducidad.Substring(_DNI.FechaCaducidad.Length - 8, 8)
        Else
            ' Uso la primera fecha como expedicion y la segunda como caducidad
            For i As Integer = 0 To arrCadDatos.GetUpperBound(0)
                If arrCadDatos(i).Length > 2 AndAlso IsNumeric(arrCadDatos(i)) Then
                    ' If an earlier call left an issue date on the object, the first numeric token
                    ' becomes the expiry instead.
                    If String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
                        _DNI.FechaExpedicion = arrCadDatos(i)
                    Else
                        ' With fewer than eight tokens, the expiry token is joined with the token
                        ' after it. Tokens A, 1234, 5678, 90, X give issue 1234 and expiry 567890.
                        ' With eight or more tokens, or when the expiry is the last token, it
                        ' stands alone.
                        If arrCadDatos.Length < 8 And i < arrCadDatos.GetUpperBound(0) Then
                            _DNI.FechaCaducidad = arrCadDatos(i) & arrCadDatos(i + 1)
                            Exit For
                        End If
                        _DNI.FechaCaducidad = arrCadDatos(i)
                        Exit For
                    End If
                End If
            Next
        End If

        ' Each date is cleaned and formatted only when set, so an empty field stays empty for the
        ' caller's routing.
        If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) Then
            _DNI.FechaCaducidad = ArreglarPosibleNumero(_DNI.FechaCaducidad)
            _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)
        End If

        If Not String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
            _DNI.FechaExpedicion = ArreglarPosibleNumero(_DNI.FechaExpedicion)
            _DNI.FechaExpedicion = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaExpedicion, True)
        End If

        Rst = True
        Return Rst
    End Function

    ''' <summary>
    ''' Takes the document number from one line. The length test counts spaces; then spaces are
    ''' removed, and a result longer than nine characters is cut to nine. The end is kept when the
    ''' last character is a letter and the start otherwise: AB12345678Z keeps 12345678Z, and
    ''' 1234567890 keeps 123456789. Lines of four or fewer characters leave NumeroDocumento
    ''' untouched.
    ''' </summary>
    Public Function ObtenerNumero_PConducirA(ByVal strLinea As String) As Resultado
        Dim Rst As New Resultado

        Rst.Codigo = EResultado.Correcto

        Try
            If strLinea.Length > 4 Then
                _DNI.NumeroDocumento = strLinea
                _DNI.NumeroDocumento = _DNI.NumeroDocumento.Replace(" ", "")
                If _DNI.NumeroDocumento.Length > 9 Then
                    If Char.IsLetter(_DNI.NumeroDocumento(_DNI.NumeroDocumento.Length - 1)) Then
                        _DNI.NumeroDocumento = _DNI.NumeroDocumento.Substring(_DNI.NumeroDocumento.Length - 9, 9)
                    Else
                        _DNI.NumeroDocumento = _DNI.NumeroDocumento.Substring(0, 9)
                    End If

                End If
            End If
        Catch ex As Exception

        End Try
        Return Rst
    End Function

#End Region

#Region "Español nuevo"

    Public Function ObtenerDatos_PConducir_NuevoA(ByVal arrOCRLimp() As String) As Resultado
        Dim Rst As New Resultado
        Dim strLinea As String = ""

        Rst.Codigo = EResultado.Correcto 'es obligatorio no retornar un error
        Dim DatoAsignado As Boolean = False
        Dim i As Integer = 0

        Dim ListaNombres As New Collection

        Try

            '2 Tratar 1ºlinea (Apellidos, Nombre)

            If arrOCRLimp(0).Length <= 3 AndAlso EsCadenaSoloLetrasConsonantes(arrOCRLimp(0)) OrElse
                   (arrOCRLimp(0).Length <= 3 AndAlso arrOCRLimp.Length >= 7) OrElse arrOCRLimp(0) = "PUN" OrElse arrOCRLimp(0) = "PU" Then
                i = 1
            End If
            _DNI.NombreApellidoPrimeroBis = ArreglarInicioNombres(arrOCRLimp(i))

            '3 Tratar 2ºlinea(alguna Ñ o si parece hebreo)
            i = i + 1
            'dependiendo la linea
            If EsCadenaSoloLetras(ArreglarInicioNombres(arrOCRLimp(i))) OrElse (arrOCRLimp.Length = 5) OrElse EsCadenaSoloLetras(ArreglarPosibleLetras(arrOCRLimp(i))) Then


                'hay casos de español nuevo cuyo arrOCRLimp.Length=6, por eso puse esto
                If arrOCRLimp(i).Trim.StartsWith("2") AndAlso arrOCRLimp.Length = 6 Then
                    ' This branch runs when line i is letters only (after either helper) or the
                    ' scan has five lines. Inside it, a six-line scan whose trimmed line i starts
                    ' with "2" makes that line the given name with no second surname.
                    _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i))
                    i = i + 1
                Else
                    ' Otherwise line i is the second surname and the next line is the given name.
                    _DNI.NombreApellidoSegundoBis = arrOCRLimp(i)
                    i = i + 1
                    _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i))
                    i = i + 1
                End If
            ElseIf EsCadenaSoloLetras(ArreglarInicioNombres(arrOCRLimp(i + 1))) Then
                ' Line i is not a name but line i + 1 is, so line i is skipped.
                _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i + 1))
                i = i + 2
            Else
                _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i))
                i = i + 1
            End If

            '4 Tratar 3ºlinea (Fecha, Provincia, Fecha de expedicion, Fecha Caducidad... )

            While (i <= arrOCRLimp.GetUpperBound(0))
                ' DatoAsignado lets each line feed at most one helper, so the expected order is a
                ' birth line, an issue line, then an expiry line. A helper that sets nothing
                ' leaves its field empty, so the next long line goes to that helper again rather
                ' than to the next field.
                strLinea = Trim(arrOCRLimp(i))

                'Tengo fecha y provincia
                If String.IsNullOrEmpty(_DNI.FechaNacimiento) AndAlso strLinea.Length > 6 Then
                    AsignarFecYPiasNac_PConducir(strLinea)
                    DatoAsignado = True
                End If

                'Tengo fecha expedicion
                If String.IsNullOrEmpty(_DNI.FechaExpedicion) AndAlso strLinea.Length > 6 AndAlso Not DatoAsignado Then
                    AsignarFecExp_PConducirNuevo(strLinea)
                    DatoAsignado = True
                End If

                'Tengo fecha Caducidad
                If String.IsNullOrEmpty(_DNI.FechaCaducidad) AndAlso strLinea.Length > 6 AndAlso Not DatoAsignado Then
                    AsignarFecCad_PConducirNuevo(strLinea)
                    DatoAsignado = True
                End If

                If Not DatoAsignado Then
                    ListaNombres.Add(strLinea)
                End If

                DatoAsignado = False
                i = i + 1
            End While

            'arreglo los numeros Carlos deberia ser (C4rl0s)
            _DNI.NombrePropioBis = ArreglarNombresyApellidosCaraA(_DNI.NombrePropioBis)
            _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosCaraA(_DNI.NombreApellidoPrimeroBis)
            _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosCaraA(_DNI.NombreApellidoSegundoBis)

            ' Same move as in the older-layout reader: an issue date after today, with no usable
            ' expiry, becomes the expiry.
            If Not String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
                Dim fechaCaducidadVariable As String = ""
                If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) Then fechaCaducidadVariable = DarFormatoFeccha(_DNI.FechaCaducidad, True)
                If fechaCaducidadVariable = "" OrElse Not IsDate(fechaCaducidadVariable) Then

                    fechaCaducidadVariable = DarFormatoFeccha(_DNI.FechaExpedicion, True)

                    'verificamos si la fecha de validez es mayor a la de hoy o sea que no este vencido el documento. Si esta vencido creemos entonces que la fehca de expedicion la metimos por error en vez de la fecha de validez.
                    Dim fechaExp As DateTime
                    Dim presult = DateTime.TryParse(fechaCaducidadVariable, fechaExp)
                    If presult AndAlso DateDiff(DateInterval.Day, fechaExp, Date.Today) < 0 Then
                        _DNI.FechaCaducidad = _DNI.FechaExpedicion
                        _DNI.FechaExpedicion = ""
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        Return Rst
    End Function
#End Region

#Region "Español extranjero nuevo"


    ''' <summary>
    ''' Reads the foreign-style front. The second line is trimmed in place and matched against fixed
    ''' prefixes, and the face type on the object can force a given-name-only reading. Remaining
    ''' lines go to the foreign birth, issue and expiry helpers. Only the first surname gets the
    ''' extra pass through ArreglarLetraSolaFinalApellidosPConducirExtranjeros. Codigo stays
    ''' Correcto on every path.
    ''' </summary>
    Public Function ObtenerDatos_PConducirExtranjero_NuevoA(ByVal arrOCRLimp() As String) As Resultado
        Dim Rst As New Resultado
        Dim strLinea As String = ""

        Rst.Codigo = EResultado.Correcto 'es obligatorio no retornar un error
        Dim DatoAsignado As Boolean = False
        Dim i As Integer = 0

        Dim ListaNombres As New Collection

        Try

            '2 Tratar 1ºlinea (Apellidos, Nombre)

            If arrOCRLimp(0).Length <= 3 AndAlso EsCadenaSoloLetrasConsonantes(arrOCRLimp(0)) OrElse
                   (arrOCRLimp(0).Length <= 3 AndAlso arrOCRLimp.Length >= 7) OrElse arrOCRLimp(0) = "PUN" OrElse arrOCRLimp(0) = "PU" Then
                i = 1
            End If
            _DNI.NombreApellidoPrimeroBis = ArreglarInicioNombres(arrOCRLimp(i))

            '3 Tratar 2ºlinea(alguna Ñ o si parece hebreo)
            i = i + 1
            ' Arrays are reference types, so this Trim also changes the caller's array; the prefix
            ' tests below rely on the trimmed value.
            arrOCRLimp(i) = arrOCRLimp(i).Trim

            If arrOCRLimp(i).StartsWith("2") OrElse arrOCRLimp(i).StartsWith("Z.") OrElse arrOCRLimp(i).StartsWith("I.") OrElse arrOCRLimp(i).StartsWith("E.") OrElse arrOCRLimp(i).StartsWith("Z ") OrElse arrOCRLimp(i).StartsWith("7.") OrElse arrOCRLimp(i).StartsWith("7 ") Then
                ' A second line with one of these prefixes is the given name alone. This branch
                ' clears NombreApellidoSegundo, whereas the other branches write
                ' NombreApellidoSegundoBis.
                _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i))
                _DNI.NombreApellidoSegundo = String.Empty
                i = i + 1
            ElseIf EsCadenaSoloLetras(ArreglarInicioNombres(arrOCRLimp(i))) OrElse (arrOCRLimp.Length = 5) OrElse EsCadenaSoloLetras(ArreglarPosibleLetras(arrOCRLimp(i))) Then
                If (arrOCRLimp(i).Trim.StartsWith("2") AndAlso arrOCRLimp.Length = 7) OrElse (arrOCRLimp(i).StartsWith("I.") OrElse arrOCRLimp(i).StartsWith("E.") OrElse arrOCRLimp(i + 1).Contains("4c") OrElse (Not EsCadenaSoloLetras(ArreglarInicioNombres(arrOCRLimp(i + 1))) AndAlso arrOCRLimp.Length = 6)) Then
                    ' Line i is also the given name alone when a seven-line scan's line i starts
                    ' with "2", when the next line contains "4c", or when a six-line scan's next
                    ' line is not letters only. These tests read line i + 1, so that line must
                    ' exist.
                    _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i))
                    _DNI.NombreApellidoSegundo = String.Empty
                    i = i + 1
                ElseIf _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PConducirItaliaCaraA OrElse _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PConducirItaliaCaraA Then 'esto lo aplicaba solo en las nuevas de Italia pero podria sucerder en Españolas nuevas
                    ' On an Italian face type, on either side, line i is the given name alone and
                    ' the second surname fields are not touched.
                    _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i))
                    i = i + 1
                Else
                    ' Otherwise line i is the second surname and the next line is the given name.
                    _DNI.NombreApellidoSegundoBis = arrOCRLimp(i)
                    i = i + 1
                    _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i))
                    i = i + 1
                End If
            ElseIf EsCadenaSoloLetras(ArreglarInicioNombres(arrOCRLimp(i + 1))) Then
                ' Line i is skipped when only line i + 1 looks like a name.
                _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i + 1))
                i = i + 2
            Else
                _DNI.NombrePropioBis = ArreglarInicioNombres(arrOCRLimp(i))
                i = i + 1
            End If

            '4 Tratar 3ºlinea (Fecha, Provincia, Fecha de expedicion, Fecha Caducidad... )

            While (i <= arrOCRLimp.GetUpperBound(0))
                ' Thresholds differ from the domestic loops. The issue helper accepts
                ' six-character lines, and the expiry helper gets any later long line while
                ' FechaCaducidad is empty or rejected by IsDate. A later line can therefore
                ' replace an unreadable expiry. IsDate follows the current culture.
                strLinea = arrOCRLimp(i).Trim

                'Tengo fecha y provincia
                If String.IsNullOrEmpty(_DNI.FechaNacimiento) AndAlso strLinea.Length > 6 Then
                    AsignarFecYPiasNac_PConducirExtranejero(strLinea)
                    DatoAsignado = True
                End If

                'Tengo fecha expedicion
                If String.IsNullOrEmpty(_DNI.FechaExpedicion) AndAlso strLinea.Length >= 6 AndAlso Not DatoAsignado Then
                    AsignarFecExp_PConducirNuevoExtranjero(strLinea)
                    DatoAsignado = True
                End If

                'Tengo fecha Caducidad
                If String.IsNullOrEmpty(_DNI.FechaCaducidad) OrElse Not IsDate(_DNI.FechaCaducidad) Then
                    If strLinea.Length > 6 AndAlso Not DatoAsignado Then
                        AsignarFecCad_PConducirNuevoExtranjero(strLinea)
                        DatoAsignado = True
                    End If
                End If

                If Not DatoAsignado Then
                    ListaNombres.Add(strLinea)
                End If

                DatoAsignado = False
                i = i + 1
            End While

            'arreglo los numeros Carlos deberia ser (C4rl0s)
            _DNI.NombrePropioBis = ArreglarNombresyApellidosCaraA(_DNI.NombrePropioBis)
            _DNI.NombreApellidoPrimeroBis = ArreglarNombresyApellidosCaraA(_DNI.NombreApellidoPrimeroBis)
            ' Runs after the general name clean-up and only on the first surname.
            _DNI.NombreApellidoPrimeroBis = ArreglarLetraSolaFinalApellidosPConducirExtranjeros(_DNI.NombreApellidoPrimeroBis)

            _DNI.NombreApellidoSegundoBis = ArreglarNombresyApellidosCaraA(_DNI.NombreApellidoSegundoBis)

            ' Same move of a future issue date into an empty or unusable expiry as in the other
            ' readers.
            If Not String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
                Dim fechaCaducidadVariable As String = ""
                If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) Then fechaCaducidadVariable = DarFormatoFeccha(_DNI.FechaCaducidad, True)
                If fechaCaducidadVariable = "" OrElse Not IsDate(fechaCaducidadVariable) Then

                    fechaCaducidadVariable = DarFormatoFeccha(_DNI.FechaExpedicion, True)

                    'verificamos si la fecha de validez es mayor a la de hoy o sea que no este vencido el documento. Si esta vencido creemos entonces que la fehca de expedicion la metimos por error en vez de la fecha de validez.
                    Dim fechaExp As DateTime
                    Dim presult = DateTime.TryParse(fechaCaducidadVariable, fechaExp)
                    If presult AndAlso DateDiff(DateInterval.Day, fechaExp, Date.Today) < 0 Then
                        _DNI.FechaCaducidad = _DNI.FechaExpedicion
                        _DNI.FechaExpedicion = ""
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        Return Rst
    End Function
#End Region


    ''' <summary>
    ''' Finds the document number. With EsExtranejro set, the lines are scanned upward, and the
    ''' method returns right after prefix stripping, skipping the dash and space removal and the
    ''' nine-character cut below. Otherwise one line is picked by line count and cleaned below. A
    ''' value already in NumeroDocumento from an earlier call makes the foreign path skip its second
    ''' scan.
    ''' </summary>
    Public Function ObtenerNumero_PConducir_NuevoA(ByVal arrOCRLimp() As String, Optional ByVal EsExtranejro As Boolean = False) As Resultado
        Dim Rst As New Resultado
        Dim TextoLinea As String = ""
        Rst.Codigo = EResultado.Correcto

        Try

            If EsExtranejro Then
                Dim i As Integer

                For i = arrOCRLimp.GetUpperBound(0) To 0 Step -1
                    TextoLinea = arrOCRLimp(i).Trim

                    'Si no tiene espacio en blanco me quedo con esa linea como numero de doc 
                    With TextoLinea
                        'agregamos que empiece con un 5 como el numero de prueba de Marruecos
                        If .Replace(" ", "").Length > 4 AndAlso .StartsWith("5") Then
                            _DNI.NumeroDocumento = TextoLinea
                            Exit For
                        End If
                        If i <= 3 Then
                            Exit For
                        End If
                    End With
                Next

                If String.IsNullOrEmpty(_DNI.NumeroDocumento) Then

                    ' Fallback scan over all lines from the bottom. It takes the first line with
                    ' more than six non-space characters that IsDate rejects, and only this path
                    ' sets OcrB.
                    For i = arrOCRLimp.GetUpperBound(0) To 0 Step -1
                        TextoLinea = arrOCRLimp(i).Trim
                        'Si no tiene espacio en blanco me quedo con esa linea como numero de doc 
                        With TextoLinea
                            If .Replace(" ", "").Length > 6 AndAlso Not IsDate(TextoLinea) Then
                                _DNI.NumeroDocumento = TextoLinea
                                _DNI.OcrB = "ITALIA NUEVO"
                                Exit For
                            End If
                        End With
                    Next
                End If

                If Not String.IsNullOrEmpty(_DNI.NumeroDocumento) Then
                    ' A short prefix is dropped. "5 ", "5-", "5." and "13 " drop two characters; a
                    ' "5" followed by more than five characters drops one; "7 ", "7-" and "7."
                    ' drop two. "5 AB123" becomes "AB123" and "5123456" becomes "123456".
                    If _DNI.NumeroDocumento.StartsWith("5 ") OrElse _DNI.NumeroDocumento.StartsWith("5-") OrElse _DNI.NumeroDocumento.StartsWith("5.") OrElse _DNI.NumeroDocumento.StartsWith("13 ") Then
                        _DNI.NumeroDocumento = _DNI.NumeroDocumento.Substring(2, _DNI.NumeroDocumento.Length - 2).Trim
                    ElseIf _DNI.NumeroDocumento.StartsWith("5") AndAlso _DNI.NumeroDocumento.Length > 6 Then
                        _DNI.NumeroDocumento = _DNI.NumeroDocumento.Substring(1, _DNI.NumeroDocumento.Length - 1).Trim
                    ElseIf _DNI.NumeroDocumento.StartsWith("7 ") OrElse _DNI.NumeroDocumento.StartsWith("7-") OrElse _DNI.NumeroDocumento.StartsWith("7.") Then
                        _DNI.NumeroDocumento = _DNI.NumeroDocumento.Substring(2, _DNI.NumeroDocumento.Length - 2).Trim
                    Else
                        ' Otherwise the number is reset to TextoLinea, the last line a scan looked
                        ' at; when a scan matched, that is the same line.
                        _DNI.NumeroDocumento = TextoLinea
                    End If

                End If

                Return Rst
            Else
                Select Case arrOCRLimp.Length
                    Case 7
                        TextoLinea = arrOCRLimp(6)
                    Case 8
                        TextoLinea = arrOCRLimp(6)
                    Case Else
                        TextoLinea = arrOCRLimp(arrOCRLimp.GetUpperBound(0))
                End Select
            End If


            ' Length is tested before trimming. "5 1234 5678 A" loses "5 " and its spaces and
            ' gives "12345678A", nine characters, kept whole. "512345678901" loses its leading 5,
            ' is still eleven characters ending in a digit, and keeps its first nine, "123456789".
            If TextoLinea.Length > 4 Then

                TextoLinea = TextoLinea.Trim

                If TextoLinea.StartsWith("5 ") OrElse TextoLinea.StartsWith("5-") Then
                    _DNI.NumeroDocumento = TextoLinea.Substring(2, TextoLinea.Length - 2)
                ElseIf TextoLinea.StartsWith("5") AndAlso TextoLinea.Length > 9 Then
                    _DNI.NumeroDocumento = TextoLinea.Substring(1, TextoLinea.Length - 1).Trim
                Else
                    _DNI.NumeroDocumento = TextoLinea
                End If

                _DNI.NumeroDocumento = _DNI.NumeroDocumento.Replace("-", "").Replace(" ", "").Trim

                If _DNI.NumeroDocumento.Length > 9 Then
                    If Char.IsLetter(_DNI.NumeroDocumento(_DNI.NumeroDocumento.Length - 1)) Then
                        _DNI.NumeroDocumento = _DNI.NumeroDocumento.Substring(_DNI.NumeroDocumento.Length - 9, 9)
                    Else
                        _DNI.NumeroDocumento = _DNI.NumeroDocumento.Substring(0, 9)
                    End If
                End If


            End If
        Catch ex As Exception

        End Try
        Return Rst
    End Function


    ''' <summary>
    ''' Issue-date helper for the new layout. One token sets nothing; two or three tokens use token
    ''' 0 and four use token 1, each cut to its last eight characters; five or more use the first
    ''' numeric token longer than two characters. When nothing is set the field stays empty, so the
    ''' caller sends its next long line here instead of to the expiry helper.
    ''' </summary>
    Private Function AsignarFecExp_PConducirNuevo(ByVal strcad As String) As Boolean
        'Asigna la fecha de expedicion
        Dim Rst As Boolean = False
        Dim arrCadDatos() As String = Nothing

        If String.IsNullOrEmpty(strcad) Then Return Rst


        arrCadDatos = strcad.Split(New Char() {" "c})
        arrCadDatos = LimpiarLineasNulasArray(arrCadDatos)

        If arrCadDatos.Length = 1 Then
            Rst = False
        ElseIf arrCadDatos.Length = 2 Or arrCadDatos.Length = 3 Then
            _DNI.FechaExpedicion = arrCadDatos(0).Trim
            If _DNI.FechaExpedicion.Length > 8 Then _DNI.FechaExpedicion = _DNI.FechaExpedicion.Substring(_DNI.FechaExpedicion.Length - 8, 8)
        ElseIf arrCadDatos.Length = 4 Then

            'Asigna fec expedicion
            _DNI.FechaExpedicion = arrCadDatos(1).Trim
            If _DNI.FechaExpedicion.Length > 8 Then _DNI.FechaExpedicion = _DNI.FechaExpedicion.Substring(_DNI.FechaExpedicion.Length - 8, 8)
        Else
            ' Uso la primera fecha como expedicion
            For i As Integer = 0 To arrCadDatos.GetUpperBound(0)

                If arrCadDatos(i).Length > 2 AndAlso IsNumeric(arrCadDatos(i)) AndAlso String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
                    _DNI.FechaExpedicion = arrCadDatos(i)
                    Exit For
                End If

            Next
        End If

        If Not String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
            _DNI.FechaExpedicion = ArreglarPosibleNumero(_DNI.FechaExpedicion)
            _DNI.FechaExpedicion = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaExpedicion, True)
        End If

        Rst = True
        Return Rst
    End Function

    ''' <summary>
    ''' Takes the last eight characters of the whole line without splitting it, so "XX 12345678"
    ''' gives "12345678", then cleans and formats them.
    ''' </summary>
    Private Function AsignarFecCad_PConducirNuevo(ByVal strcad As String) As Boolean
        Dim Rst As Boolean = False
        If String.IsNullOrEmpty(strcad) Then Return Rst


        If strcad.Length > 8 Then
            _DNI.FechaCaducidad = strcad.Substring(strcad.Length - 8, 8)
        Else
            _DNI.FechaCaducidad = strcad
        End If

        If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) Then
            _DNI.FechaCaducidad = ArreglarPosibleNumero(_DNI.FechaCaducidad)
            _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)
        End If

        Rst = True
        Return Rst
    End Function

    ''' <summary>
    ''' Reads a foreign birth line. A leading label means the rest is the date. A line containing
    ''' "/" takes the first token with a slash. A place already set to "FRANCIA" takes the first
    ''' eight characters. Any other line is compacted and either split on dashes or read after a
    ''' short label. The place defaults to "EXTRANJERO" and is flagged as a country. Returns True
    ''' only when a date is left to format.
    ''' </summary>
    Private Function AsignarFecYPiasNac_PConducirExtranejero(ByVal strcad As String) As Boolean
        Dim Rst As Boolean = False
        Dim arrCadDatos() As String = Nothing

        Dim invertirFecha As Boolean = False

        'generamos estos ifs para darle tratamiento diferente a la Fecha nac si tiene un punto o un /
        If String.IsNullOrEmpty(strcad) Then Return Rst

        strcad = strcad.Trim

        '3- 8/2/78  ESPAÑA
        If strcad.StartsWith("3.") OrElse strcad.StartsWith("3 ") OrElse strcad.StartsWith("L ") OrElse strcad.StartsWith("X.") OrElse strcad.StartsWith("a.") Then
            _DNI.FechaNacimiento = strcad.Substring(2, strcad.Length - 2).Trim

            ' A dash at index 4 marks year-first order. Once spaces and dashes are removed,
            ' "yyyy-mm-dd" becomes "yyyymmdd". The swap below reads characters 6-7, 4-5 and 0-3 to
            ' give "ddmmyyyy", which needs at least eight characters.
            If _DNI.FechaNacimiento.Contains("-") AndAlso _DNI.FechaNacimiento.Length > 5 AndAlso _DNI.FechaNacimiento(4) = "-" Then
                invertirFecha = True
            End If
            _DNI.FechaNacimiento = _DNI.FechaNacimiento.Replace(" ", "").Replace("-", "").Trim

            If _DNI.FechaNacimiento.Length > 8 Then _DNI.FechaNacimiento = _DNI.FechaNacimiento.Substring(0, 8)

            If invertirFecha Then 'si tiene - es porque es es aaaa-mm-dd y debemos invertir la fecha
                _DNI.FechaNacimiento = _DNI.FechaNacimiento.Substring(6, 2) & _DNI.FechaNacimiento.Substring(4, 2) & _DNI.FechaNacimiento.Substring(0, 4)
            End If

            If String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) Then _DNI.ProvinciaNacimiento = "EXTRANJERO"

        ElseIf strcad.Contains("/") Then
            ' 13-14/6/95 IMM
            'entonces debemos dejar la fecha separada por / y los espacios serían la provincia
            arrCadDatos = strcad.Split(New Char() {" "c})
            arrCadDatos = LimpiarLineasNulasArray(arrCadDatos)

            'leemos hasta que veamos el primer "/" y ahí es la fecha. Puede que en la primera linea se haya metido la fecha
            If arrCadDatos(0).Contains("/") Then
                _DNI.FechaNacimiento = arrCadDatos(0).Trim
            Else
                For i As Integer = 1 To arrCadDatos.GetUpperBound(0)
                    If arrCadDatos(i).Contains("/") Then
                        _DNI.FechaNacimiento = arrCadDatos(i).Trim
                        Exit For
                    End If
                Next

            End If
            ' Slashes are dropped so the later steps get the date without separators; "dd/mm/yy"
            ' becomes "ddmmyy".
            _DNI.FechaNacimiento = _DNI.FechaNacimiento.Replace("/", "")
        ElseIf _DNI.ProvinciaNacimiento = "FRANCIA" AndAlso strcad.Length >= 8 Then
            ' ProvinciaNacimiento holds "FRANCIA" only if something set it before this call, such
            ' as ObtenerPie_PConducir_NuevoFrances, so calling order decides whether this branch
            ' runs.
            _DNI.FechaNacimiento = strcad.Substring(0, 8)
        Else
            'sacamos los espacios
            Dim strCadAux As String = strcad.Replace(" ", "").Replace("-", "").Trim

            ' If the compacted line has more than thirteen characters and is letters only from
            ' index 10 on, the original line is split on dashes and read like the domestic helper.
            ' One token is judged by type; two are date and place; three put the place last and
            ' join the first two when the second is shorter than eight. Four or more tokens set
            ' nothing.
            If strCadAux.Length > 13 AndAlso EsCadenaSoloLetras(strCadAux.Substring(10, strCadAux.Length - 10)) Then

                arrCadDatos = strcad.Split(New Char() {"-"c})
                arrCadDatos = LimpiarLineasNulasArray(arrCadDatos)

                If arrCadDatos.Length = 1 Then
                    Rst = False

                    If IsNumeric(arrCadDatos(0)) Then
                        Me._DNI.FechaNacimiento = arrCadDatos(0).Trim
                    ElseIf EsCadenaSoloLetras(arrCadDatos(0)) Then
                        Me._DNI.ProvinciaNacimiento = arrCadDatos(0)
                    Else
                        If arrCadDatos(0).Length > 8 Then
                            Me._DNI.FechaNacimiento = arrCadDatos(0).Substring(0, arrCadDatos(0).Length - 8)
                            Me._DNI.ProvinciaNacimiento = arrCadDatos(0).Substring(arrCadDatos(0).Length - 8, 8)
                        End If
                    End If

                ElseIf arrCadDatos.Length = 2 Then

                    Me._DNI.ProvinciaNacimiento = arrCadDatos(1).Trim
                    Me._DNI.FechaNacimiento = arrCadDatos(0).Trim
                    If Me._DNI.FechaNacimiento.Length > 8 Then Me._DNI.FechaNacimiento = Me._DNI.FechaNacimiento.Substring(Me._DNI.FechaNacimiento.Length - 8, 8)

                ElseIf arrCadDatos.Length = 3 Then

                    Me._DNI.ProvinciaNacimiento = arrCadDatos(2).Trim
                    If arrCadDatos(1).Trim.Length < 8 Then
                        Me._DNI.FechaNacimiento = arrCadDatos(0).Trim & arrCadDatos(1).Trim
                    Else
                        Me._DNI.FechaNacimiento = arrCadDatos(1).Trim
                    End If

                End If

            Else

                ' Otherwise, a first space at index 1 to 3 marks a short label that is dropped,
                ' and the rest is checked for year-first order, compacted and kept to eight
                ' characters. Without such a label, the whole compacted line is the date.
                Dim indexEspacio = strcad.IndexOf(" ")
                If indexEspacio <= 3 AndAlso indexEspacio >= 1 Then

                    strCadAux = strcad.Substring(indexEspacio, strcad.Length - indexEspacio).Trim

                    If strCadAux.Contains("-") AndAlso strCadAux.Length > 5 AndAlso strCadAux(4) = "-" Then
                        invertirFecha = True
                    End If
                    strCadAux = strCadAux.Replace(" ", "").Replace("-", "").Trim

                    If strCadAux.Length > 8 Then strCadAux = strCadAux.Substring(0, 8)

                    If invertirFecha Then 'si tiene - es porque es es aaaa-mm-dd y debemos invertir la fecha
                        strCadAux = strCadAux.Substring(6, 2) & strCadAux.Substring(4, 2) & strCadAux.Substring(0, 4)
                    End If
                End If

                _DNI.FechaNacimiento = strCadAux
                If String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) Then _DNI.ProvinciaNacimiento = "EXTRANJERO"


            End If
        End If


        ' Whichever path ran, a date of eight or more characters is cut to its last eight.
        If _DNI.FechaNacimiento.Length >= 8 Then _DNI.FechaNacimiento = _DNI.FechaNacimiento.Substring(_DNI.FechaNacimiento.Length - 8, 8)

        If String.IsNullOrEmpty(_DNI.ProvinciaNacimiento) Then _DNI.ProvinciaNacimiento = "EXTRANJERO"
        ' The flag is set on every call with a non-empty line, even when the place came from the
        ' line itself.
        _DNI.ProvinciaNacimientoEsUnPais = True

        If Not String.IsNullOrEmpty(_DNI.FechaNacimiento) Then
            _DNI.FechaNacimiento = ArreglarPosibleNumero(_DNI.FechaNacimiento)
            ' DarFormatoFeccha gets False here, where the other dates use True, and
            ' ValidarFechaNacPorAño runs only when the formatted value contains a slash.
            _DNI.FechaNacimiento = ModFuncionesCadenas.DarFormatoFeccha(Me._DNI.FechaNacimiento, False)
            _DNI.FechaNacimiento = _DNI.FechaNacimiento.Replace("/4", "/1")
            If _DNI.FechaNacimiento.Contains("/") Then _DNI.FechaNacimiento = ValidarFechaNacPorAño(Me._DNI.FechaNacimiento)
            Rst = True
        End If

        Return Rst
    End Function

    ''' <summary>
    ''' Foreign issue-date helper. An eight-character line is used as is. A "4a" or "4." label is
    ''' stripped, with year-first detection. A line with a slash yields a ten-character slice. Any
    ''' other line is compacted after any short label is dropped. Returns False only for empty
    ''' input.
    ''' </summary>
    Private Function AsignarFecExp_PConducirNuevoExtranjero(ByVal strcad As String) As Boolean
        'Asigna la fecha de expedicion
        Dim Rst As Boolean = False
        Dim invertirFecha As Boolean = False

        If String.IsNullOrEmpty(strcad) Then Return Rst

        strcad = strcad.Trim

        If strcad.Length = 8 Then
            _DNI.FechaExpedicion = strcad
        ElseIf strcad.StartsWith("4a") OrElse strcad.StartsWith("4.") Then

            If strcad.Contains("-") Then
                strcad = strcad.Replace(" ", "").Replace(".", "")
                ' Once spaces and dots are gone, the label sits at 0-1 and a four-digit year at
                ' 2-5, so a dash at index 6 marks year-first order. "4a.yyyy-mm-dd" becomes
                ' "4ayyyy-mm-dd", then "4ayyyymmdd" (ten characters). Characters 2 onward give
                ' "yyyymmdd", which the swap below turns into "ddmmyyyy".
                If strcad(6) = "-" Then invertirFecha = True
                strcad = strcad.Replace("-", "")
                If strcad.Length > 10 Then
                    _DNI.FechaExpedicion = strcad.Substring(2, 8)
                Else
                    _DNI.FechaExpedicion = strcad.Substring(2, strcad.Length - 2)
                End If
            Else
                strcad = strcad.Replace(" ", "").Replace(".", "").Replace("-", "")
                If strcad.Length > 10 Then '10 de marroco
                    _DNI.FechaExpedicion = strcad.Substring(2, 8)
                Else
                    _DNI.FechaExpedicion = strcad.Substring(2, strcad.Length - 2) '25/05/2026
                End If
            End If
        ElseIf strcad.Contains("/") Then
            Dim indice = strcad.IndexOf(" ")

            ' The slice is taken from the start when the first space is at index 10 or later. It
            ' starts just after the space when more than ten characters follow it, and otherwise
            ' from the start when the line has ten or more characters. "ab dd/mm/yyyy x" has its
            ' space at 2 and twelve characters after it, so "dd/mm/yyyy" is taken.
            If indice >= 10 Then
                _DNI.FechaExpedicion = strcad.Substring(0, 10)
            ElseIf strcad.Length > indice + 11 Then
                _DNI.FechaExpedicion = strcad.Substring(indice + 1, 10)
            ElseIf strcad.Length >= 10 Then
                _DNI.FechaExpedicion = strcad.Substring(0, 10)
            End If

            _DNI.FechaExpedicion = _DNI.FechaExpedicion.Replace("/", "")
        Else
            Dim indice = strcad.IndexOf(" ")
            ' A first space at index 1 to 3 marks a short label that is dropped; the rest is
            ' compacted and kept to eight characters.
            If indice <= 3 AndAlso indice >= 1 Then
                strcad = strcad.Substring(indice, strcad.Length - indice).Trim
                strcad = strcad.Replace(" ", "").Replace(".", "").Replace("-", "")
                If strcad.Length > 8 Then '21 68 15 58
                    _DNI.FechaExpedicion = strcad.Substring(0, 8)
                Else
                    _DNI.FechaExpedicion = strcad
                End If

            Else
                ' With no short label, the whole line is compacted. More than ten characters drop
                ' the first two and keep eight; nine or ten keep the first eight; shorter values
                ' are kept whole.
                strcad = strcad.Replace(" ", "").Replace(".", "").Replace("-", "")

                If strcad.Length > 10 Then '10 de marroco
                    _DNI.FechaExpedicion = strcad.Substring(2, 8)
                ElseIf strcad.Length > 8 Then
                    _DNI.FechaExpedicion = strcad.Substring(0, 8)
                Else
                    _DNI.FechaExpedicion = strcad
                End If
            End If


        End If

        ' The swap applies only in the labeled dash case, where the value is "yyyymmdd" by this
        ' point.
        If Not String.IsNullOrEmpty(_DNI.FechaExpedicion) Then
            If invertirFecha Then 'si tiene - es porque es es aaaa-mm-dd y debemos invertir la fecha
                _DNI.FechaExpedicion = _DNI.FechaExpedicion.Substring(6, 2) & _DNI.FechaExpedicion.Substring(4, 2) & _DNI.FechaExpedicion.Substring(0, 4)
            End If
            _DNI.FechaExpedicion = ArreglarPosibleNumero(_DNI.FechaExpedicion)
            _DNI.FechaExpedicion = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaExpedicion, True)
        End If

        Rst = True
        Return Rst
    End Function

    ''' <summary>
    ''' Foreign expiry helper, parallel to the issue helper. Labels "4d", "db" and "4b" are stripped
    ''' with the same year-first detection; otherwise a short label before the first space is
    ''' dropped, or the compacted line is sliced by length and separators. Slashes are removed
    ''' before formatting. Returns False only for empty input.
    ''' </summary>
    Private Function AsignarFecCad_PConducirNuevoExtranjero(ByVal strcad As String) As Boolean
        Dim Rst As Boolean = False
        Dim invertirFecha As Boolean = False

        If String.IsNullOrEmpty(strcad) Then Return Rst

        strcad = strcad.Trim

        'agregamos esto ya que puede que venga como pasaria si el tipo tiene una T una D y una fecha (se puede ver en marroco) 
        If strcad.StartsWith("4d") OrElse strcad.StartsWith("db") OrElse strcad.StartsWith("4b") Then
            strcad = strcad.Replace(" ", "").Replace(".", "")
            If strcad.Contains("-") AndAlso strcad.Length > 6 AndAlso strcad(6) = "-" Then invertirFecha = True
            strcad = strcad.Replace("-", "")
            If strcad.Length > 10 Then
                _DNI.FechaCaducidad = strcad.Substring(2, 8)
            Else
                _DNI.FechaCaducidad = strcad.Substring(2, strcad.Length - 2)
            End If
        Else
            Dim indice = strcad.Trim.IndexOf(" ")

            If indice <= 3 AndAlso indice >= 1 Then
                ' After the label, dashes are removed but slashes are kept. A value over eight
                ' characters with a slash is kept whole up to ten characters; beyond ten, a
                ' leading letter is skipped before ten characters are taken. Without a slash, the
                ' first eight are kept.
                strcad = strcad.Substring(indice, strcad.Length - indice).Trim
                strcad = strcad.Replace(" ", "").Replace(".", "").Replace("-", "")
                If strcad.Length > 8 Then
                    If strcad.Contains("/") Then
                        If strcad.Length > 10 Then
                            If EsCadenaCorrectaSoloLetras(strcad.Substring(0, 1)) Then
                                _DNI.FechaCaducidad = strcad.Substring(1, 10)
                            Else
                                _DNI.FechaCaducidad = strcad.Substring(0, 10)
                            End If

                        Else
                            _DNI.FechaCaducidad = strcad
                        End If

                    Else
                        _DNI.FechaCaducidad = strcad.Substring(0, 8)
                    End If

                Else
                    _DNI.FechaCaducidad = strcad
                End If
            Else
                strcad = strcad.Replace(" ", "").Replace(".", "")
                ' With no short label and ten or more characters, a value with a slash keeps its
                ' last ten characters. A dash at index 6 marks year-first order, and, as in the
                ' plain case, characters 2 to 9 are taken past a two-character prefix. Nine
                ' characters keep the first eight; shorter values stay whole.
                If strcad.Length >= 10 Then
                    If strcad.Contains("/") Then
                        strcad = strcad.Replace("-", "")
                        _DNI.FechaCaducidad = strcad.Substring(strcad.Length - 10, 10)
                        _DNI.FechaCaducidad = _DNI.FechaCaducidad.Replace("/", "")
                    ElseIf strcad.Contains("-") AndAlso strcad.Length > 6 AndAlso strcad(6) = "-" Then
                        invertirFecha = True
                        strcad = strcad.Replace("-", "")
                        _DNI.FechaCaducidad = strcad.Substring(2, 8)
                    Else
                        _DNI.FechaCaducidad = strcad.Substring(2, 8) 'hay algunas veces que sale el primer numero raro por eso ponemos este subs
                    End If
                ElseIf strcad.Length > 8 Then
                    _DNI.FechaCaducidad = strcad.Substring(0, 8)
                Else
                    _DNI.FechaCaducidad = strcad
                End If
            End If
        End If


        If Not String.IsNullOrEmpty(_DNI.FechaCaducidad) Then
            ' A year-first value turns from "yyyymmdd" into "ddmmyyyy" here, before slashes are
            ' stripped and the string is cleaned and formatted.
            If invertirFecha Then 'si tiene - es porque es es aaaa-mm-dd y debemos invertir la fecha
                _DNI.FechaCaducidad = _DNI.FechaCaducidad.Substring(6, 2) & _DNI.FechaCaducidad.Substring(4, 2) & _DNI.FechaCaducidad.Substring(0, 4)
            End If

            _DNI.FechaCaducidad = _DNI.FechaCaducidad.Replace("/", "")
            _DNI.FechaCaducidad = ArreglarPosibleNumero(_DNI.FechaCaducidad)
            _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidad, True)
        End If

        Rst = True
        Return Rst
    End Function


#Region "Pie nuevo frances"

    ''' <summary>
    ''' Reads one footer line at fixed character offsets into the number, the expiry and a surname,
    ''' and marks the birth place as the country "FRANCIA". Codigo stays Correcto on every path.
    ''' </summary>
    Public Function ObtenerPie_PConducir_NuevoFrances(ByVal arrOCRLimp() As String) As Resultado

        Dim Rst As New Resultado
        Dim TextoLinea As String = ""
        Rst.Codigo = EResultado.Correcto

        Try

            ' The scan runs upward from the last line. It stops at the first line of at least 14
            ' characters without spaces, or at index 3 or below, and TextoLinea keeps that line.
            For i As Integer = arrOCRLimp.GetUpperBound(0) To 0 Step -1
                TextoLinea = arrOCRLimp(i).Replace(" ", "")

                If TextoLinea.Length >= 14 Then
                    Exit For
                ElseIf i <= 3 Then
                    Exit For
                End If
            Next


            ' On the space-free line, characters 5-13 are the number, 15-20 a six-character expiry
            ' and 21-28 the surname. If the scan stopped on a line shorter than fourteen
            ' characters, this Substring throws and nothing below is set, including the birth
            ' place.
            _DNI.NumeroDocumento = TextoLinea.Substring(5, 9)
            _DNI.NumeroDocumentoConfianza = 100

            ' Setting "FRANCIA" here is what lets the foreign birth helper take the first eight
            ' characters of a later birth line as the date.
            _DNI.ProvinciaNacimiento = "FRANCIA"
            _DNI.ProvinciaNacimientoConfianza = 100
            _DNI.ProvinciaNacimientoEsUnPais = True

            If TextoLinea.Length > 21 Then

                ' Needs more than 21 characters so the six expiry characters exist; they then get
                ' the usual number clean-up and formatting.
                _DNI.FechaCaducidad = TextoLinea.Substring(15, 6)
                _DNI.FechaCaducidad = ArreglarPosibleNumero(Me._DNI.FechaCaducidad)
                _DNI.FechaCaducidad = ModFuncionesCadenas.DarFormatoFeccha(Me._DNI.FechaCaducidad, True)

                If IsDate(_DNI.FechaCaducidad) Then

                    ' A formatted year before 1990 gets a new century: the first six and last two
                    ' characters are kept, with "20" between them, so a ten-character "dd/mm/19xy"
                    ' becomes "dd/mm/20xy" at lower confidence. When IsDate rejects the value, no
                    ' confidence is set.
                    If Year(CDate(_DNI.FechaCaducidad)) < 1990 Then
                        _DNI.FechaCaducidad = _DNI.FechaCaducidad.Substring(0, 6) & "20" & Right(_DNI.FechaCaducidad, 2)
                        _DNI.FechaCaducidadConfianza = 95
                    Else
                        _DNI.FechaCaducidadConfianza = 100
                    End If
                End If
            End If

            If TextoLinea.Length >= 29 Then

                ' Written to NombreApellidoPrimero, not the Bis field that the front readers fill,
                ' with "<" fillers removed from the eight characters.
                _DNI.NombreApellidoPrimero = TextoLinea.Substring(21, 8).Replace("<", "")
                _DNI.NombreApellidoPrimeroConfianza = 95

            End If

        Catch ex As Exception

        End Try

        Return Rst
    End Function

#End Region

#End Region

End Class
