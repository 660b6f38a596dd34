''' <summary>
''' Parses cleaned OCR text lines from foreign identity documents into the fields of one shared
''' obmezaDocumentoIdentidad held in _DNI. It also copies the raw machine-readable-zone rows into
''' glProcesarMRZ. ObtenerDatos_Extrajeros_A scans the rows top down and ObtenerDatos_Extrajeros_B
''' bottom up; both first count ICAO-like rows with NumeroLineasIcaoLimpias and send two-row zones
''' to ObtenerDatos_DosLineasICAO. Each line parser cuts fixed character positions, choosing among
''' fallbacks by the offset of the first "&lt;", the line length, the document face type or the
''' issuing country, and passes each piece through the ModFuncionesCadenas digit or letter
''' correctors. Country codes are settled by calling DedicirCodigoPaisEmisor,
''' DedicirCodigoPaisNacionalidad and then DedicirCodigoPaisEmisorNacionalidad, whose last step
''' reconciles the first two by their confidence values, so that order matters.
''' </summary>
Friend Class Class_ExtranjerosObtenerDatos

    ''' <summary>
    ''' Target of every parser in the class, assigned only in the constructor; all calls on one
    ''' instance therefore accumulate into the same object, and a later parse overwrites an earlier
    ''' one field by field rather than starting clean.
    ''' </summary>
    Private Property _DNI() As obmezaDocumentoIdentidad

    ''' <summary>
    ''' DNI arrives as Object and is converted to obmezaDocumentoIdentidad when it is assigned.
    ''' Any other type throws InvalidCastException here, before any parsing starts.
    ''' </summary>
    Sub New(ByVal DNI As Object)
        _DNI = DNI
    End Sub


    ''' <summary>
    ''' Three-line zone entry point that scans rows top down. Exactly two ICAO rows go to the
    ''' two-row parser; zero rows return at once with nothing parsed; any other count takes the
    ''' first row containing "&lt;&lt;" as the first zone line and the rows after it as second and
    ''' third. Results are written to _DNI, and the returned Resultado only reports failure from the
    ''' two-row path.
    ''' </summary>
    Public Function ObtenerDatos_Extrajeros_A(ByVal arrOCRLimp() As String) As Resultado


#Region "Crear variables"


        ' oResultado starts as Correcto and is replaced only by the two-row parser, so the
        ' three-line path reports Correcto even when no field could be read.
        Dim oResultado As New Resultado
        Dim strcad As String = ""


        oResultado.Codigo = EResultado.Correcto


#End Region


        'Inicializando variables
        Dim i As Integer = 0
        ' n is the row index and i the reading state: 0 means no first zone line found yet, and 1,
        ' 2 or 3 mean the first, first plus second, or all three rows were consumed; only i = 0 is
        ' tested, so after the first match no later row is taken as a first line.
        Dim n As Integer = 0
        Dim col As New Collection

        Try
            ' NumeroLineasIcaoLimpias counts rows holding "<<" with at least 6 characters, rows of
            ' 27 to 31 characters containing "BEL" or "BGR", and a 30-character row at index 1; a
            ' two-row zone of this kind gives 2 and takes the early return below.
            Dim numeroLineasICao = NumeroLineasIcaoLimpias(arrOCRLimp)

            If numeroLineasICao = 2 Then
                'Obtenemos datos comprobamos si estamos leyendo una cara b de extranjero y si es correcta entonces está completa
                'y podemos continuar y procesar los datos si hay alguna informacion adicional al resultado podemos sumarlas

                oResultado = ObtenerDatos_DosLineasICAO(arrOCRLimp)

                ' OcrB is marked "MRZ" only when the zone produced a document number, so an empty
                ' NumerDocumentoOCRB leaves OcrB as it was.
                If Not String.IsNullOrEmpty(_DNI.NumerDocumentoOCRB) Then
                    _DNI.OcrB = "MRZ"
                End If
                'Entonces no sera necesario leer más lineas y devolveremos el resultado
                Return oResultado

            ElseIf numeroLineasICao = 0 Then
                'Si no se han leido lineas icao habra que asegurarse y volver a leer los datos de izq a derecha
                'es posible que el operario haya leido con el revez hacia abajo
                Return oResultado
            End If


            'Si numero de lineas leídas es distinto cero guardamos la primera linea icao y vamos comprobando
            'las siguientes, asignando los datos de segunda y tercera a la vez
            While n < arrOCRLimp.GetUpperBound(0)
                ' The loop runs while n is below the upper bound, so the last array element is
                ' never examined as a candidate first line; it can still be reached as the second
                ' or third row of an earlier match.
                strcad = Trim(arrOCRLimp(n))
                'Aqui sustituye el ? por < para identificar las lineas icao
                strcad = strcad.Replace("?", "<")

                ' The "?" to "<" replacement is applied only to this row; the neighbouring rows at
                ' n + 1 and n + 2 are tested and parsed as they came in, untrimmed.
                If i = 0 AndAlso strcad.IndexOf("<<") >= 0 AndAlso strcad.Length >= 6 Then
                    i = 1
                    ' A second row is accepted when it has a "<" after its first character or is
                    ' at least 30 characters long, so a full-length row whose fillers were misread
                    ' can still be used.
                    If n + 1 <= arrOCRLimp.GetUpperBound(0) Then
                        If arrOCRLimp(n + 1).IndexOf("<") > 0 OrElse arrOCRLimp(n + 1).Length >= 30 Then
                            ' The second row is parsed before the first because
                            ' AsignarPrimeraLineaICAO_Extranejro runs the country deciders, and
                            ' DedicirCodigoPaisNacionalidad reads the CodigoPaisOCRB that
                            ' AsignarSegundaLineaICAOExtranejeroB has just written.
                            Me.AsignarSegundaLineaICAOExtranejeroB(arrOCRLimp(n + 1))
                            Me.AsignarPrimeraLineaICAO_Extranejro(strcad)
                            ' The third row is tried only when it exists; if the array ends at n +
                            ' 1, neither n nor i moves here and the loop simply advances one row.
                            If (n + 2) <= arrOCRLimp.GetUpperBound(0) Then
                                If arrOCRLimp(n + 2).IndexOf("<") > 0 Then
                                    Me.AsignarTerceraLineaICaODniB(arrOCRLimp(n + 2))
                                    ' Skipping the consumed rows, together with the increment at
                                    ' the bottom of the loop, moves n past the last zone row; in
                                    ' the else branch only the second row is skipped.
                                    n = n + 2
                                    i = 3
                                Else
                                    n = n + 1
                                    i = 2
                                End If
                            End If
                        End If
                    End If

                End If
                n = n + 1


            End While

            ' col receives no items in this method, so the loop body is never entered and strcad
            ' keeps the last row value assigned inside the While loop.
            For Each strcad In col
            Next
            ' AsignarPrimeraLineaICaO_DosLineas returns at once for a null string or one under 7
            ' characters; otherwise it overwrites PrimeraLineaMRZ under its 36-character rule,
            ' sets MRZDosLineas and re-parses the name through AsignarTerceraLineaICaODniB.
            AsignarPrimeraLineaICaO_DosLineas(strcad)

            If Not String.IsNullOrEmpty(_DNI.NumerDocumentoOCRB) Then
                _DNI.OcrB = "MRZ"
            End If
        Catch ex As Exception

        End Try

        ' The catch block is empty, so an exception midway, such as a Substring past the end of a
        ' short row, leaves the fields already written in _DNI and still returns oResultado.
        Return oResultado


    End Function


    ''' Obtenemos los datos dependiendo del Tipo de Documento de Extranjero que nos haya 
    ''' devuelto el sistema de detección automática, de las lineas que sean posibles OCR
    ''' Asignamos los datos a _Dni
    Public Function ObtenerDatos_Extrajeros_B(ByVal arrOCRLimp() As String) As Resultado


#Region "Crear variables"


        ' Bottom-up variant for faces read as a whole: dates near the zone are preferred, so the
        ' scan starts at the last row. The result is Correcto unless the two-row parser reports
        ' ErrorProcesar.
        Dim oResultado As New Resultado
        Dim strcad As String = ""


        oResultado.Codigo = EResultado.Correcto


#End Region


        'Inicializando variables
        Dim nLineas As Integer = 0
        ' nLineas is both the current row index and the loop counter; it starts at the upper bound
        ' and counts down to 0.
        Dim col As New Collection
        Dim i As Integer = 0
        'i indica el estado de lectura
        ' valor 0 inidica que no se ha leido ninguna linea
        ' valor 1 indica que se ha leido la primera linea ICAO y no se debe volver a tratar
        Try
            'Asignaremos las lineas de abajo arriba porque los datos más cercanos al MRZ 
            'suelen ser más fiables

            'Primero preciamos el total de datos
            nLineas = arrOCRLimp.GetUpperBound(0)

            ' The condition is (count 1 or 2 and no face is a Poland 2015 or Belgium back) OrElse
            ' front is old Germany OrElse front is France. The last two tests therefore send those
            ' fronts to the two-row parser even with a count of 0. A count of 2 with
            ' IDBelgicaCaraB on either face skips the two-row parser and, being non-zero, falls
            ' through to the bottom-up scan.
            Dim numeroLineasIcao = NumeroLineasIcaoLimpias(arrOCRLimp)

            'SI selecciona el tipo de imagen correcto (cara b), obtenemos los datos de las dos lineas icao
            If (numeroLineasIcao <= 2 AndAlso numeroLineasIcao > 0 AndAlso _
                _DNI.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.IDPolonia2015CaraB AndAlso _
                _DNI.TipoDeDocumentoReverso <> obmezaTipoCarasDocumento.IDPolonia2015CaraB AndAlso _
                _DNI.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.IDBelgicaCaraB AndAlso _
                _DNI.TipoDeDocumentoReverso <> obmezaTipoCarasDocumento.IDBelgicaCaraB) OrElse _
                _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.IDAlemaniaAntiguoCaraA OrElse _
                _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.IDFranciaCaraA Then

                ' ObtenerDatos_DosLineasICAO sets ErrorProcesar only when it finds no usable row,
                ' and that code is returned unchanged.
                oResultado = ObtenerDatos_DosLineasICAO(arrOCRLimp)

                'Si la linea ICAO se encuentra correcta volveremos al salir de la funcion obtenerDatos
                Return oResultado

            ElseIf numeroLineasIcao = 0 Then
                'Si no ha leído ninguna linea icao no continuamos procesando más datos
                Return oResultado
            End If


            'Empezamos a leer de abajo hacia arriba
            While nLineas >= 0
                ' Trimming and the "?" to "<" replacement apply to the current row only; the rows
                ' above it are tested and parsed raw.
                strcad = Trim(arrOCRLimp(nLineas))
                strcad = strcad.Replace("?", "<")

                ' 1r. Bucle buscamos la Ultima Linea 
                If i = 0 And strcad.IndexOf("<") > 0 Then
                    ' The lowest row with a "<" after its first character becomes the third,
                    ' name-bearing zone line; setting i stops any higher row from being taken
                    ' again. And is the non-short-circuit operator, so IndexOf runs even once i is
                    ' non-zero.
                    i = 1
                    Me.AsignarTerceraLineaICaODniB(strcad)

                    ' Both upper rows must exist before either is used, so a zone with only one
                    ' row above the name line yields no second or first line; the length threshold
                    ' here is 28, not the 30 used in ObtenerDatos_Extrajeros_A.
                    If (nLineas - 2) >= 0 Then
                        If arrOCRLimp(nLineas - 1).IndexOf("<") > 0 OrElse arrOCRLimp(nLineas - 1).Length >= 28 Then
                            'Si la linea anterior esta bien leida asignariamos los datos
                            Me.AsignarSegundaLineaICAOExtranejeroB(arrOCRLimp(nLineas - 1))
                            ' The first zone line is accepted only with a "<" after its first
                            ' character; otherwise only the second row is consumed and i becomes
                            ' 2.
                            If arrOCRLimp(nLineas - 2).IndexOf("<") > 0 Then
                                Me.AsignarPrimeraLineaICAO_Extranejro(arrOCRLimp(nLineas - 2))
                                ' Together with the decrement at the loop end, this moves the scan
                                ' above the rows already parsed, so they are not reused as date
                                ' candidates.
                                nLineas = nLineas - 2
                                i = 3
                            Else
                                nLineas = nLineas - 1
                                i = 2
                            End If
                        End If
                    End If
                End If

                ' Every row of 6 to 10 characters is tried as a date, whatever the value of i, so
                ' a short row already used as a zone line can also be taken as a date if it
                ' formats to one.
                If strcad.Length >= 6 AndAlso strcad.Length <= 10 Then
                    'Esta condicion debe de estar fuera de lo anterior para capturar el primer dato
                    'es mas facil leer estas fechas ya que no contienen sello de goma
                    Dim prcad As String = ModFuncionesCadenas.DarFormatoFeccha(strcad, True)
                    ' DarFormatoFeccha reformats the text and IsDate must accept the result; rows
                    ' that do not form a valid date are ignored.
                    If IsDate(prcad) Then
                        ' Scanning bottom up, the first valid date fills FechaExpedicion and every
                        ' later, higher one overwrites FechaCaducidad. Valid dates at rows 5, 3
                        ' and 1 give issue from row 5 and expiry from row 1. If FechaExpedicion
                        ' was already set by an earlier call, every date goes to FechaCaducidad.
                        If (String.IsNullOrEmpty(_DNI.FechaExpedicion)) Then
                            _DNI.FechaExpedicion = prcad
                        Else
                            _DNI.FechaCaducidad = prcad
                        End If
                    End If
                End If
                nLineas = nLineas - 1

            End While
        Catch ex As Exception

        End Try


        ' As in ObtenerDatos_Extrajeros_A, exceptions are swallowed and the fields written before
        ' the failure remain in _DNI.
        Return oResultado


    End Function

#Region "PROPIEDADES DE LECTURA"


    ''' <summary>
    ''' Extraction is delegated to ModExpresionesRegulares.ObtenerFechas_eDniCarA; an empty result
    ''' leaves FechaNacimientoCaraA untouched and returns False.
    ''' </summary>
    Private Function AsignarFechaNac_eDniCaraA(ByVal strcad As String) As Boolean
        Dim bResultado As Boolean = False

        Dim strfec As String = ""

        strfec = ModExpresionesRegulares.ObtenerFechas_eDniCarA(strcad)
        If strfec <> "" Then
            _DNI.FechaNacimientoCaraA = strfec
            bResultado = True
        End If

        Return bResultado
    End Function
    ''' <summary>
    ''' Uses the same extractor as AsignarFechaNac_eDniCaraA, so both give the same date for the
    ''' same line; only the target field differs.
    ''' </summary>
    Private Function AsignarFechaCad_eDniCaraA(ByVal strcad As String) As Boolean
        Dim bResultado As Boolean = False

        Dim strfec As String = ""

        strfec = ModExpresionesRegulares.ObtenerFechas_eDniCarA(strcad)
        If strfec <> "" Then
            _DNI.FechaCaducidad = strfec
            bResultado = True
        End If

        Return bResultado
    End Function
#End Region


#Region "PROPIEDADES DNI B"


    ''' <summary>
    ''' Returns False on every path, so success shows only as a new NombrePadres value.
    ''' </summary>
    Private Function AsignarPadres_eDniB(ByVal STRCAD As String) As Boolean
        'Los datos vienen al revez, Los apellidos y Nombre de los padre van al revez tanbien
        Dim bResultado As Boolean = False
        Dim strcadPadres As String = ""

        ' Text of 3 characters or fewer is rejected before cleaning, and NombrePadres keeps its
        ' previous value.
        If STRCAD.Length <= 3 Then Return bResultado 'Verificar que existen los datos

        'Quitamos los titulos de padre y madre
        STRCAD = ModFuncionesCadenas.LimpiarTituloPadresSexoDniB(STRCAD)

        strcadPadres = (STRCAD)
        ' Misreads of the gap between the two parents' names (" I ", " 1 " and " ¡") become " / ";
        ' for example "JUAN I ANA" becomes "JUAN / ANA" before the accent and syllable passes.
        strcadPadres = strcadPadres.Replace(" I ", " / ")
        strcadPadres = strcadPadres.Replace(" 1 ", " / ")
        strcadPadres = strcadPadres.Replace(" ¡", " / ")
        _DNI.NombrePadres = ModFuncionesCadenas.QuitarAcentosLeidosOCR(strcadPadres)
        _DNI.NombrePadres = ModFuncionesCadenas.ArreglarSilabas(_DNI.NombrePadres)

        Return bResultado

    End Function
#End Region


#Region "PROPIEDADES ICAO"


    ''' <summary>
    ''' Province text is cut from the right. With a last space, the last word is dropped; if the new
    ''' last word is not all letters it is dropped too. "MADRID 28001 M" loses "M" at index 12, then
    ''' " 28001" at index 6, leaving "MADRID". With no space the whole trimmed string is used.
    ''' </summary>
    Private Function AsignarProvinciaDniB(ByVal STRCAD As String) As Boolean
        Dim bResultado As Boolean = False
        Dim strcadPadres As String = ""
        Dim i As Integer = -1

        'Cortamos por el primer espacio, Es posible que primera columna provincia
        'trozo de codigo postal, segunda columna provincia. Tomando desde el último espacio
        'hasta el final obtendremos una cadena con los espacios quitados


        i = STRCAD.LastIndexOf(" ")
        If i >= 0 Then
            'Quitamos los espacios extras de los extremos
            strcadPadres = STRCAD.Substring(0, i).Trim
            'Buscamos el siguiente espacio desde el final
            i = strcadPadres.LastIndexOf(" ") 'Si solo hay un espacio utilizamos ese espacio
            If i >= 0 AndAlso Not ModFuncionesCadenas.EsCadenaSoloLetras(strcadPadres.Substring(i, strcadPadres.Length - i)) Then
                'Ya tenemos texto si tiene más de una palabra
                strcadPadres = STRCAD.Substring(0, i + 1).Trim

            End If
        Else
            strcadPadres = STRCAD.Trim
        End If

        ' The returned flag only tells whether the kept text is all letters; Provincia is assigned
        ' either way.
        If ModFuncionesCadenas.EsCadenaSoloLetras(strcadPadres) Then
            bResultado = True
        End If

        'Corregimos los espacios antes del nombre de provicia y localidad
        _DNI.Provincia = ModFuncionesCadenas.ArreglarInicioLocyProvincia(strcadPadres)

        Return bResultado

    End Function
    ''' <summary>
    ''' Second row of a 30-character three-line zone (birth date, check, sex, expiry, check,
    ''' nationality, composite check). After spaces are removed, fields are cut at positions chosen
    ''' by the offset of the first "&lt;", with a length-based fallback when no "&lt;" is present.
    ''' </summary>
    Private Function AsignarSegundaLineaICAOExtranejeroB(ByVal STRCAD As String) As Boolean
        'En pasaporte Español solo estan las Lineas icao, y los datos podemos obtenerlos de esa linea
        'en dni extranjero solo hay una linea ICAO y solo nos tomaremos los dato que incluyan en esa 

        Dim bResultado As Boolean = False

        Dim strLineaNombre As String = ""

        ' Rejects null or empty input before any cutting; the second test below catches a row that
        ' was nothing but spaces.
        If String.IsNullOrEmpty(STRCAD) Then Return False

        STRCAD = STRCAD.Replace(" ", "") 'para limpiar la linea ICAO de espacios

        If String.IsNullOrEmpty(STRCAD) Then Return bResultado
        STRCAD = STRCAD.Trim

        'Si ya está cogida una linea completa solo la sustituimos por otra completa
        If Not String.IsNullOrEmpty(glProcesarMRZ.SegundaLineaMRZ) AndAlso glProcesarMRZ.SegundaLineaMRZ.Length = 30 Then
            If STRCAD.Length = 30 Then glProcesarMRZ.SegundaLineaMRZ = STRCAD
        Else
            glProcesarMRZ.SegundaLineaMRZ = STRCAD
        End If

        'Comprobamos donde empieza el separador

        'Asignamos los datos mayormente cogiéndolos por el final de la linea
        Dim SeparadorProv As Integer = STRCAD.IndexOf("<")

        ' A row without any "<" goes to AsignarSegundaLineaICAOExtranjSinSeparador, which chooses
        ' positions by row length instead.
        If SeparadorProv = -1 Then
            'Intentamos obtener los datos sin el separador para cubrir los fallos del OCR
            bResultado = AsignarSegundaLineaICAOExtranjSinSeparador(STRCAD)
            Return bResultado
        Else
            ' On a Slovenian back face a separator at 17 is treated as 18, so the row is cut with
            ' a full three-character nationality.
            If SeparadorProv = 17 Then 'Puede ser que una linea de 31 no movida
                If _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.IDEsloveniaCaraB OrElse _
                    _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.IDEsloveniaCaraB Then
                    SeparadorProv = 18
                End If
            End If

            ' Case order decides which branch wins: 18 and 17 come first, so Is < 18 covers 0 to
            ' 16, followed by > 20, 20 and 19.
            Select Case SeparadorProv
                ' Standard layout. "8001014M3001015ESP<<<<<<<<<<<4" has its first "<" at 18,
                ' giving birth "800101", check "4", sex "M", expiry "300101", check "5",
                ' nationality "ESP" and composite check "4" from the last character.
                Case 18
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    _DNI.SexoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(7, 1))
                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                    _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                    _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                    _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
                    bResultado = True

                ' Same layout with only two nationality characters before the separator, each
                ' passed through the letter corrector.
                Case 17
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    _DNI.SexoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(7, 1))
                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                    _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                    _DNI.CodigoPaisOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(15, 2))
                    _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
                    bResultado = True
                ' No branch inside this case sets bResultado, so the function returns False even
                ' after fields were written; offsets 3, 4 and 5 match no branch and write nothing.
                Case Is < 18
                    ' With the separator at 15 or 16, the nationality is read from the three
                    ' characters just after it, and sex is stored without the letter corrector.
                    If SeparadorProv >= 15 Then
                        'Es el caso en que se han leido ya 15 digitos. Fecha Nac, Sexo, Fecha CaD y Nac
                        _DNI.CodigoPaisOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(SeparadorProv + 1, 3))
                        _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                        _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                        _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                    ElseIf SeparadorProv >= 8 Then
                        ' Offsets 8 to 14 yield only birth date, check digit and sex; a sex
                        ' character the corrector leaves numeric is replaced by "M".
                        _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(7, 1))
                        'Percibido entre (8, 14) probamos con dni
                        If IsNumeric(_DNI.SexoOCRB) Then _DNI.SexoOCRB = "M"
                    ElseIf SeparadorProv = 7 Then
                        ' With the separator at 7 (the sex position), the expiry block is located
                        ' between this "<" and the next. In "8001014<3001015ESP<<<<" the next "<"
                        ' is at 18, giving "3001015ESP" (10 characters): expiry "300101", check
                        ' "5", nationality "ESP".
                        _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
                        _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        'Tenemos que saber donde acaba la siguiente cadena hasta Fecha de caducidad
                        Dim SeparadorFin As Integer = STRCAD.IndexOf("<", SeparadorProv + 1)
                        If SeparadorFin > -1 Then
                            strLineaNombre = STRCAD.Substring(SeparadorProv + 1, SeparadorFin - SeparadorProv - 1)
                            ' Remaining length decides what it holds: over 7 means expiry, check
                            ' and nationality; exactly 7 means expiry and check; exactly 6 means
                            ' expiry only; anything shorter is skipped.
                            Select Case strLineaNombre.Length
                                Case Is > 7 'Tenemos fechacad, 3digito, PAISISO3
                                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strLineaNombre.Substring(0, 6))
                                    _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strLineaNombre.Substring(6, 1))
                                    _DNI.CodigoPaisOCRB = strLineaNombre.Substring(7, strLineaNombre.Length - 7)
                                Case 7
                                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strLineaNombre.Substring(0, 6))
                                    _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strLineaNombre.Substring(6, 1))
                                Case 6
                                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strLineaNombre.Substring(0, 6))
                            End Select

                        End If
                    ElseIf SeparadorProv <= 2 Then
                        'NO proporciona mas datos de los que tenemos
                        _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
                        ' For a separator at 0, 1 or 2 the fixed standard positions are read
                        ' regardless of the separator.
                        _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(7, 1))
                        _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                        _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                        'Ultimo dato del codigo
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                    ElseIf SeparadorProv >= 6 Then
                        ' Only offset 6 reaches this branch, since 7 and above are handled
                        ' earlier; only the birth date is taken.
                        _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    End If

                ' Offsets over 20 are read with the standard fixed positions, as in Case 18.
                Case Is > 20
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                    _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                    _DNI.SexoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(7, 1))
                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                    _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                    _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                    _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
                    bResultado = True
                ' Both variants read expiry at 10–15, its check at 16 and nationality at 17–19,
                ' and set sex to "M" without reading it. The text "IVI" picks a 6-character birth
                ' date; otherwise the birth date spans 7 characters and its check sits at 7.
                Case Is = 20 'Pasaporte de Francia no lee bien el código pais y la fecha de caducidad en las cadenas icao B
                    If STRCAD.Contains("IVI") Then
                        _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = "M"
                        _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(10, 6))
                        _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(16, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(17, 3)
                        _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
                        bResultado = True
                    Else
                        _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 7))
                        _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                        _DNI.SexoOCRB = "M"
                        _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(10, 6))
                        _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(16, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(17, 3)
                        _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
                        bResultado = True
                    End If
                Case Is = 19
                    ' Digits at 7 and 8 mean an extra character after the birth check: expiry
                    ' moves to 9–14 and nationality to 16–18, with sex set to "M". Otherwise, a
                    ' letter at 8 is read as the sex after a 7-character birth date; if neither
                    ' holds, nothing is written.
                    If IsNumeric(STRCAD.Substring(7, 2)) Then
                        _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                        _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                        _DNI.SexoOCRB = "M"
                        _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                        _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                        _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                        _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
                        bResultado = True
                    Else
                        If Char.IsLetter(STRCAD.Chars(8)) Then
                            _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 7)).Trim
                            _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(7, 1))
                            _DNI.SexoOCRB = STRCAD.Chars(8)
                            _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(9, 6)).Trim
                            _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                            _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                            _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
                            bResultado = True
                        End If
                    End If
            End Select
        End If

        Return bResultado

    End Function
    ''' <summary>
    ''' Name row of the three-line zone. Surnames come before "&lt;&lt;" and given names after it,
    ''' with single "&lt;" separating words. The raw row is stored in TereceraLineaMRZ under the
    ''' same 30-character rule before any "&lt;" check, so even a row that is then rejected is kept.
    ''' </summary>
    Private Function AsignarTerceraLineaICaODniB(ByVal STRCAD As String) As Boolean

        Dim bResultado As Boolean = False

        Dim strLineaNombre As String = ""
        Dim memLineaNombre() As String

        If String.IsNullOrEmpty(STRCAD) Then Return False
        If Not String.IsNullOrEmpty(glProcesarMRZ.TereceraLineaMRZ) AndAlso glProcesarMRZ.TereceraLineaMRZ.Length = 30 Then
            If STRCAD.Length = 30 Then glProcesarMRZ.TereceraLineaMRZ = STRCAD
        Else
            glProcesarMRZ.TereceraLineaMRZ = STRCAD
        End If


        ' The "<" test runs on the row before spaces are removed, so a row whose only "<" lies
        ' past a space still counts.
        Dim SeparadorIcao As Integer = STRCAD.IndexOf("<")

        ' 1. Si no hay separador no hay nada mas que hacer ni comprobar
        If SeparadorIcao = -1 Then
            Return False
        End If

        STRCAD = STRCAD.Replace(" ", "") 'Limpiamos espacios

        'Si el last char es un separador estara completo el nombre
        If STRCAD.EndsWith("<") Then
            ' A trailing "<" means the filler was reached, so the name was not cut off by the line
            ' end.
            _DNI.EstaNombreCompletoMRZ = True
        Else
            _DNI.EstaNombreCompletoMRZ = False
        End If

        'Primero solicitamos datos de nombre propio, Nombre apellido 1 y apellido 2
        SeparadorIcao = STRCAD.IndexOf("<<")

        ' 2. Detectamos si estan datos completos separados correctamente
        If SeparadorIcao >= 0 Then

            ' Everything from "<<" to the end becomes the given name. For "AAA<BBB<<CCC<DDD<<<",
            ' "<" becomes a space and trimming leaves "CCC DDD", while "AAA<BBB" is split below
            ' into surnames.
            strLineaNombre = STRCAD.Substring(SeparadorIcao, STRCAD.Length - SeparadorIcao)
            strLineaNombre = strLineaNombre.Replace("<", " ").Trim()
            _DNI.NombrePropioCaraOCRB = strLineaNombre

            'Obtenemos la linea de apellidos
            memLineaNombre = STRCAD.Substring(0, SeparadorIcao).Split("<")

            ' The number of "<"-separated surname pieces decides how they are shared between first
            ' and second surname; "<<" at index 0 gives a single empty piece, so the first surname
            ' becomes empty.
            Select Case memLineaNombre.Length

                Case 2
                    ' When nothing follows "<<", the second piece is taken as the given name
                    ' instead of a second surname.
                    If String.IsNullOrEmpty(strLineaNombre) Then
                        _DNI.NombreApellidoPrimeroOCRB = memLineaNombre(0)
                        _DNI.NombrePropioCaraOCRB = memLineaNombre(1)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = memLineaNombre(0)
                        _DNI.NombreApellidoSegundoOCRB = memLineaNombre(1)
                    End If
                    bResultado = True
                Case 3
                    ' With three pieces, if the middle one passes EsArticulo it joins the third as
                    ' second surname. Otherwise the first two form the first surname, and
                    ' confidence 22 is stored when the first piece is not an article either.
                    _DNI.NombreApellidoSegundoOCRB = memLineaNombre(2)
                    _DNI.NombreApellidoPrimeroOCRB = memLineaNombre(0)
                    If ModExpresionesRegulares.EsArticulo(memLineaNombre(1)) Then
                        _DNI.NombreApellidoSegundoOCRB = memLineaNombre(1) & " " & memLineaNombre(2)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = memLineaNombre(0) & " " & memLineaNombre(1)
                        If Not ModExpresionesRegulares.EsArticulo(memLineaNombre(0)) Then
                            _DNI.NombreApellidoPrimeroConfianza = 22
                        End If
                    End If
                    bResultado = True
                Case Is < 2
                    ' Split always returns at least one element, so this is the single-piece case:
                    ' the whole surname part is the first surname.
                    _DNI.NombreApellidoPrimeroOCRB = memLineaNombre(0)
                    bResultado = True
                Case Is > 3
                    ' With four or more pieces, the last is the second surname and all others, in
                    ' order, form the first surname.
                    _DNI.NombreApellidoSegundoOCRB = memLineaNombre(memLineaNombre.GetUpperBound(0))
                    _DNI.NombreApellidoPrimeroOCRB = memLineaNombre(0)
                    For n As Integer = 1 To memLineaNombre.GetUpperBound(0) - 1
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & memLineaNombre(n)
                    Next
                    bResultado = True

            End Select

        Else 'CUARTO CAPTURAR LO QUE HAY SIN SEPARADOR
            ' Without "<<" no given name is set here and NombrePropioCaraOCRB keeps its earlier
            ' value. Pieces that pass EsArticulo are added to the first surname until the first
            ' non-article piece, which closes it; the next piece starts the second surname.
            ' "AAA<BBB<CCC<DDD" with no articles gives "AAA BBB" and "CCC DDD".
            memLineaNombre = STRCAD.Split("<")
            _DNI.NombreApellidoPrimeroOCRB = memLineaNombre(0)

            'Segun el orden habitual icao
            '- Nombre, Apellido 1, ... y apellido 2
            'Habria que saber donde esta el nombre, suele ser despues del apellido
            SeparadorIcao = 0
            For n As Integer = 1 To memLineaNombre.GetUpperBound(0)
                If SeparadorIcao = 0 Then
                    If ModExpresionesRegulares.EsArticulo(memLineaNombre(n)) Then 'Si esta separado por espacios, se suele leer apellido 2 como artculo
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & memLineaNombre(n)
                    Else
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB & " " & memLineaNombre(n)
                        SeparadorIcao = 1 'El apellido 1 esta completo
                    End If
                ElseIf SeparadorIcao = 1 Then
                    _DNI.NombreApellidoSegundoOCRB = memLineaNombre(n)
                    bResultado = True
                    SeparadorIcao = 2
                Else
                    'apellido2 puede tener varios espacios, pero el nombre solo uno por el momento
                    _DNI.NombreApellidoSegundoOCRB = _DNI.NombreApellidoSegundoOCRB & " " & memLineaNombre(n)
                End If
            Next
        End If


        ' s. Comprobaciones de apellido1 y apellido2, dos palabras unidas hacia delante y solo dos letras
        If Not String.IsNullOrEmpty(_DNI.NombreApellidoSegundoOCRB) And _
        Not String.IsNullOrEmpty(_DNI.NombreApellidoPrimeroOCRB) Then
            ' Both checks read _DNI, so surnames left by an earlier call also take part. A last
            ' word of up to 3 letters (length minus the space index is at most 4) that passes
            ' EsArticulo is moved to the front of the second surname: "AAA DE" and "BBB" would
            ' become "AAA" and "DE BBB".
            Dim prima As Integer = _DNI.NombreApellidoPrimeroOCRB.LastIndexOf(" ") 'posicion del ultimo separador
            If prima > 0 AndAlso _DNI.NombreApellidoPrimeroOCRB.Length - prima <= 4 Then
                memLineaNombre = _DNI.NombreApellidoPrimeroOCRB.Split(" ")
                If ModExpresionesRegulares.EsArticulo(memLineaNombre(memLineaNombre.GetUpperBound(0))) Then
                    _DNI.NombreApellidoSegundoOCRB = (_DNI.NombreApellidoPrimeroOCRB.Substring(prima, _DNI.NombreApellidoPrimeroOCRB.Length - prima)).Trim & " " &
                        _DNI.NombreApellidoSegundoOCRB
                    _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, prima).Trim
                    'si la palabra anterior al que se acaba de poner en el segundo apellido es un artículo también va a parar al segundo apellido
                    If memLineaNombre.Length >= 3 AndAlso ModExpresionesRegulares.EsArticulo(memLineaNombre(memLineaNombre.GetUpperBound(0) - 1)) Then
                        ' A word before the moved article that also passes EsArticulo follows it;
                        ' the first surname is then shortened by that word's length.
                        _DNI.NombreApellidoSegundoOCRB = memLineaNombre(memLineaNombre.GetUpperBound(0) - 1) & " " & _DNI.NombreApellidoSegundoOCRB
                        _DNI.NombreApellidoPrimeroOCRB = _DNI.NombreApellidoPrimeroOCRB.Substring(0, _DNI.NombreApellidoPrimeroOCRB.Length - memLineaNombre(memLineaNombre.GetUpperBound(0) - 1).Length)
                    End If
                End If
            End If
        End If

        ' CodigoPais is the nationality set by the deciders before this call. For "FRA", a numeric
        ' given name is cleared, and only the surnames pass through ArreglarNombresyApellidosOCRB.
        If _DNI.CodigoPais = "FRA" AndAlso IsNumeric(_DNI.NombrePropioCaraOCRB) Then
            _DNI.NombrePropioCaraOCRB = ""
            _DNI.NombreApellidoPrimeroOCRB = ModFuncionesCadenas.ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoPrimeroOCRB)
            _DNI.NombreApellidoSegundoOCRB = ModFuncionesCadenas.ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoSegundoOCRB)
        Else
            _DNI.NombrePropioCaraOCRB = ModFuncionesCadenas.ArreglarNombresyApellidosOCRB(_DNI.NombrePropioCaraOCRB)
            _DNI.NombreApellidoPrimeroOCRB = ModFuncionesCadenas.ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoPrimeroOCRB)
            _DNI.NombreApellidoSegundoOCRB = ModFuncionesCadenas.ArreglarNombresyApellidosOCRB(_DNI.NombreApellidoSegundoOCRB)

        End If

        Return bResultado
    End Function
    ''' <summary>
    ''' Cleans the address in three passes, in order: OCR accent removal, syllable repair with
    ''' trimming, then street-type code correction; each pass works on the previous result stored in
    ''' Domicilio.
    ''' </summary>
    Public Sub AsignarDomicio(ByVal scad As String)
        _DNI.Domicilio = ModFuncionesCadenas.QuitarAcentosLeidosOCR(scad)
        _DNI.Domicilio = ModFuncionesCadenas.ArreglarSilabas(_DNI.Domicilio).Trim
        _DNI.Domicilio = ModFuncionesCadenas.ArreglarCodigoVias(_DNI.Domicilio)

    End Sub

    ''' <summary>
    ''' The result is True only when the array has exactly 11 elements; the size is tested before
    ''' elements 6 and 8 are read.
    ''' </summary>
    Public Function EsCaraBLeidaenColumnas(ByVal arrLin() As String) As Boolean
        'Hay dni que la cara b no esta leida en zonas, si las posiciones de zona comentada son correctas es que
        'esta leida en columnas
        If arrLin.GetUpperBound(0) = 10 AndAlso ModExpresionesRegulares.EsLineaSexo(arrLin(6)) AndAlso arrLin(8).IndexOf("<") > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region


    ''' <summary>
    ''' Splits a nationality line whose last three characters are the country code: "MARRUECOSMAR"
    ''' gives code "MAR" and nation "MARRUECOS". A line whose first three characters are numeric, or
    ''' that is 3 characters or shorter, is left alone.
    ''' </summary>
    Private Function AsignarPaisNac(ByVal strcad As String) As Boolean
        Dim bResultado As Boolean = False

        If strcad.Length > 3 And Not IsNumeric(strcad.Substring(0, 3)) Then
            _DNI.CodigoPaisCaraA = Right(strcad, 3)
            _DNI.CodigoPaisCaraA = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.CodigoPaisCaraA))
            _DNI.Nacion = strcad.Substring(0, strcad.Length - 3)
            _DNI.Nacion = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.Nacion))
            bResultado = True
        End If

        Return bResultado
    End Function

    ''' <summary>
    ''' Splits a place-of-birth line into birth date, place and three-character province code. The
    ''' date ends at the first space found at index 5 or later; the code is the last three
    ''' characters. "010180 RABAT MAR" gives date "010180", place "RABAT" and code "MAR".
    ''' </summary>
    Private Function AsignarFecha_Lugar_CodPaisNac(ByVal strcad As String) As Boolean

        Dim bResultado As Boolean = False
        Dim strFechaNac As String = ""
        Dim strcaArr() As String

        strcad = strcad.Trim
        'Buscaremos el separador de codigo provincia, como extranjero siempre tiene tres digitos puede
        'ir del (0, 5, 6, 7, 8) (puede ser uno mas por los espacios), aunque tendra 5 posiciones mimimo

        Dim separador As Integer = 0

        ' The loop advances from space to space until one at index 5 or more is found; if none
        ' exists, it falls back to the first space from index 1, and with no space at all the
        ' method returns False.
        If strcad.Length > 5 Then
            Do Until separador >= 5 Or separador = -1
                separador = strcad.IndexOf(" ", separador + 1)
            Loop 'fIN BUCLE DEL SEPARADO

            If separador = -1 Then
                separador = strcad.IndexOf(" ", 1)
            End If
            If separador = -1 Then Return False
            strFechaNac = strcad.Substring(0, separador)

            ' A date prefix under 5 or over 9 characters is rejected without writing any field.
            If strFechaNac.Length < 5 Or strFechaNac.Length > 9 Then
                bResultado = False
            Else

                ' With more than 7 non-space characters, a 6-character token is preferred: "12
                ' 010180 RABAT MAR" has its separator at 9, prefix "12 010180", and picks
                ' "010180"; without such a token the spaces are simply removed.
                If strFechaNac.Replace(" ", "").Length > 7 Then
                    strcaArr = Split(strFechaNac, " ")
                    For Each strcad2 As String In strcaArr
                        If strcad2.Length = 6 Then
                            strFechaNac = strcad2
                            Exit For
                        End If
                    Next
                    If strFechaNac.Length <> 6 Then
                        strFechaNac = strFechaNac.Replace(" ", "")
                    End If

                Else
                    strFechaNac = strFechaNac.Replace(" ", "")
                End If

                _DNI.FechaNacimientoCaraA = ModFuncionesCadenas.ArreglarPosibleNumero(strFechaNac)

                _DNI.ProvinciaNacimiento = Right(strcad, 3)
                _DNI.ProvinciaNacimiento = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.ProvinciaNacimiento))
                _DNI.LugarNacimiento = strcad.Substring(separador + 1, strcad.Length - separador - 1)

                ' The place must be longer than the 3-character code to return True; the date and
                ' province are already written even when this fails.
                If _DNI.LugarNacimiento.Length > 3 Then
                    _DNI.LugarNacimiento = _DNI.LugarNacimiento.Substring(0, _DNI.LugarNacimiento.Length - 3).Trim
                    _DNI.LugarNacimiento = ModFuncionesCadenas.QuitarAcentosLeidosOCR(ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.LugarNacimiento))
                    bResultado = True
                End If
            End If
        End If


        Return bResultado
    End Function


    'Comprobamos primero los 2 separadores icao 
    Private Function AsignarPrimeraLineaICAO_Extranejro(ByVal STRCAD As String) As Boolean
        ' First row of a 30-character three-line zone: type letters at 0–1, issuing country at
        ' 2–4, then document number and check digit. Spaces are removed into strcadAux for
        ' parsing, while the raw row with spaces is what PrimeraLineaMRZ stores. The number layout
        ' is chosen by document face type, then by issuing country.
        Dim bResultado As Boolean = False

        Dim strcadAux As String = ""
        Dim ultimaPos As Integer = 0
        Dim iSeparadorPrimer As Integer = 0
        Dim iSeparadorSegu As Integer = 0
        Dim alineasSep() As String

        If String.IsNullOrEmpty(STRCAD) Then Return bResultado

        strcadAux = STRCAD.Replace(" ", "").Trim 'Borramos Los espacios para saber donde esta el error

        ' The 30-character keep rule compares the raw row length, spaces included, not the cleaned
        ' length.
        If Not String.IsNullOrEmpty(glProcesarMRZ.PrimeraLineaMRZ) AndAlso glProcesarMRZ.PrimeraLineaMRZ.Length = 30 Then
            If STRCAD.Length = 30 Then glProcesarMRZ.PrimeraLineaMRZ = STRCAD
        Else
            glProcesarMRZ.PrimeraLineaMRZ = STRCAD
        End If

        ' The type letters need more than 2 characters, and the issuing country needs at least 5,
        ' before they are read.
        If strcadAux.Length > 2 Then
            _DNI.LetrasTipoDocumentoMRZ = ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(0, 2))
        End If

        If strcadAux.Length >= 5 Then
            _DNI.CodigoPaisCaraA = strcadAux.Substring(2, 3)
            _DNI.CodigoPaisCaraA = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.CodigoPaisCaraA)
        End If

        'Si la linea icao b ya se ha leido Hay codigo pais
        If Not String.IsNullOrEmpty(_DNI.CodigoPaisOCRB) Then
            ' The nationality code from the second row is corrected for letters here, before
            ' DedicirCodigoPaisNacionalidad reads it below.
            _DNI.CodigoPaisOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.CodigoPaisOCRB)
        End If

        'Dediciondo el pais del emisor y de la nacionalidad 
        Me.DedicirCodigoPaisEmisor()
        ' Nationality is decided after the issuing country because the short-code branch compares
        ' against CodigoPaisEmisor, and the reconcile call that follows needs both results.
        Me.DedicirCodigoPaisNacionalidad()
        Me.DedicirCodigoPaisEmisorNacionalidad()

        ' A row too short to hold a number clears NumerDocumentoOCRB, after the country fields
        ' have already been set.
        If strcadAux.Length < 6 Then
            _DNI.NumerDocumentoOCRB = ""
            Return False
        End If

        ' The text after the 5-character type and country prefix is split on "<" and passed
        ' through ModArrayOCR.LimpiarLineasNulasArray; piece 0 holds the number candidate and
        ' later pieces feed several country rules.
        alineasSep = strcadAux.Substring(5, strcadAux.Length - 5).Split("<")

        alineasSep = ModArrayOCR.LimpiarLineasNulasArray(alineasSep)

        ultimaPos = alineasSep.GetUpperBound(0)

        'Comprobar que solo antes del primer separador hay información
        strcadAux = alineasSep(0)

        ' An empty first piece clears CodigoPaisCaraA, but the decider results already computed
        ' from it remain in _DNI.
        If strcadAux = "" Then

            _DNI.CodigoPaisCaraA = ""
            Return False

        End If

        '1. Detectamos cual sera el documento
        If _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaLituaniaCaraB OrElse _
            _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaLituaniaCaraB Then
            ' Lithuanian residence permit: with more than 12 characters, the character 12 from the
            ' end is the check digit and the last 11 form the number; the type letters are forced
            ' to "IR".
            If strcadAux.Length > 12 Then
                _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 12, 1))
                strcadAux = strcadAux.Substring(strcadAux.Length - 11, 11)
                _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)
            Else
                _DNI.NumerDocumentoOCRB = strcadAux
            End If
            _DNI.LetrasTipoDocumentoMRZ = "IR"

        ElseIf _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaItaliaCaraB OrElse _
            _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaItaliaCaraB Then
            ' Italian residence permit: with more than 9 characters, the last is the check digit,
            ' and the number is one corrected letter followed by corrected digits; the type is
            ' forced to "CP".
            If strcadAux.Length > 9 Then
                _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 1, 1))
                strcadAux = strcadAux.Substring(0, strcadAux.Length - 1)
                _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(0, 1)) & ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(1, strcadAux.Length - 1))
            Else
                _DNI.NumerDocumentoOCRB = strcadAux
            End If
            _DNI.LetrasTipoDocumentoMRZ = "CP"
        ElseIf (_DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraB OrElse _
            _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaCaraB OrElse _
            _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.PermisoResidenciaIRCaraB OrElse _
            _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PermisoResidenciaIRCaraB OrElse _
            _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.NIECaraB OrElse _
            _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIECaraB OrElse _
            _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.NIEEstudianteCaraB OrElse _
            _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIEEstudianteCaraB OrElse _
            _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.NIEAntiguoCaraB OrElse _
            _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NIEAntiguoCaraB) AndAlso _
            alineasSep.GetUpperBound(0) >= 1 AndAlso Not alineasSep(1) Is Nothing AndAlso alineasSep(1).Length > 0 Then

            'Primera letra, numeros y letra final
            _DNI.NumerDocumentoOCRB = alineasSep(1).Substring(0, 1) & _
               ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1).Substring(1, alineasSep(1).Length - 2)) & _
               ModFuncionesCadenas.ArreglarPosibleLetras(alineasSep(1).Substring(alineasSep(1).Length - 1, 1))

        Else
            'Si no hay manera de saberlo por el tipo de documento decidimos por el pais emisor
            Select Case _DNI.CodigoPaisEmisor
                ' CodigoPaisEmisor was set by DedicirCodigoPaisEmisor just above. For these four
                ' codes, the last character of piece 0 is the check digit and the rest is the
                ' number.
                Case "FIN", "CZE", "BGR", "PRT"
                    'Caso 1. leemos la linea 
                    _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 1, 1))
                    strcadAux = strcadAux.Substring(0, strcadAux.Length - 1)
                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)

                ' Three letters then six digits: "ABC123456" is split at 3; anything shorter than
                ' 9 characters is kept as read.
                Case "POL" 'POLONIA
                    'Caso 2. Leemos desde pos (0, 3), (3, 6)
                    If strcadAux.Length >= 9 Then
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(0, 3)) & ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(3, 6))
                    Else
                        _DNI.NumerDocumentoOCRB = strcadAux
                    End If

                ' Two letters then digits; exactly 10 characters means the last is the check
                ' digit, so "AB12345678" gives number "AB1234567" and check "8".
                Case "EST", "ROU" 'ESTONIA, RUMANIA
                    'Caso 3. Dos letras y numeros, si son 10 caracteres el ultimo es el digito de control
                    If strcadAux.Length > 2 Then
                        If strcadAux.Length = 10 Then
                            _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 1, 1))
                            _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(0, 2)) & ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(2, strcadAux.Length - 3))
                        Else
                            _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(0, 2)) & ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(2, strcadAux.Length - 2))
                        End If

                    Else
                        _DNI.NumerDocumentoOCRB = strcadAux
                    End If


                ' The check digit is read at index 10 and the number from the first 9 characters,
                ' so index 9 is in neither field.
                Case "SVN" 'ESLOVENIA
                    'Caso 4. El digito de control esta en la posicion 10
                    _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(10, 1))
                    strcadAux = strcadAux.Substring(0, 9)
                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)

                ' The last character is the check digit; the number is not digit-corrected, only
                ' "Ó" is replaced by "6".
                Case "DEU" 'ALEMANIA
                    _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 1, 1))
                    _DNI.NumerDocumentoOCRB = strcadAux.Substring(0, strcadAux.Length - 1)
                    _DNI.NumerDocumentoOCRB = _DNI.NumerDocumentoOCRB.Replace("Ó", "6")

                ' When a second piece exists it replaces the first as the source of the number,
                ' and its last character becomes the check digit.
                Case "LTU" 'LITUANIA
                    'No podemos confiar en la primera cadena porque viene normalmente al revez
                    If ultimaPos >= 1 Then
                        strcadAux = alineasSep(1)
                    End If
                    _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 1, 1))
                    strcadAux = strcadAux.Substring(0, strcadAux.Length - 1)
                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)

                ' The check digit is the first character of piece 1; the number is two corrected
                ' letters followed by corrected digits from piece 0.
                Case "SVK" 'ESLOVAQUIA
                    'El digito de control es el primer caracter de la segunda cadena icao
                    If ultimaPos >= 1 Then
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1).Substring(0, 1))
                    End If
                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(0, 2)) & ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(2, strcadAux.Length - 2))

                Case "BEL" 'BELGICA
                    ' With a non-empty piece 1, its last character is the check digit and the rest
                    ' of it is appended to piece 0, joining a number split by stray fillers.
                    ' Otherwise a piece of 10 or more characters has its check digit at index 9.
                    If ultimaPos >= 1 AndAlso Not String.IsNullOrEmpty(alineasSep(1)) Then
                        'Seguimos la secuencia
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1).Substring(alineasSep(1).Length - 1, 1))
                        'Debido a un error de lectura en la linea icao b en la que el ld estaba separado por más de dos espacios de la primera linea
                        strcadAux = alineasSep(0) & alineasSep(1).Substring(0, alineasSep(1).Length - 1)
                    ElseIf strcadAux.Length >= 10 Then
                        'El decimo caracter es el digito de control
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(9, 1))
                        strcadAux = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(0, 9))
                    End If
                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)

                Case "PAK" 'PAKISTAN
                    ' The check digit is the last character of piece 1; if that piece is longer
                    ' than 6, all but its last 6 characters are appended to the number.
                    If ultimaPos >= 1 Then
                        If Not String.IsNullOrEmpty(alineasSep(1)) Then
                            'Seguimos la secuencia
                            _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1).Substring(alineasSep(1).Length - 1, 1))
                            If alineasSep(1).Length > 6 Then
                                strcadAux = alineasSep(0) & alineasSep(1).Substring(0, alineasSep(1).Length - 6)
                            End If
                        End If
                    End If
                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)

                Case "MLT" 'MALTA Situacion conocida la primera parte de datos en la primera linea es incorrecta
                    ' With at least four pieces, the number comes from piece 2 and the check digit
                    ' from the whole of piece 1. The number keeps its last character as a letter
                    ' and digit-corrects the rest.
                    If ultimaPos > 2 Then
                        strcadAux = alineasSep(2)
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1))
                    End If

                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(0, strcadAux.Length - 1)) & _
                            ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(strcadAux.Length - 1, 1)) 'Sacamos las letras del tipo

                ' Over 8 characters, the last is the check digit. Otherwise the whole piece is the
                ' number, and the check digit is the first character of piece 1.
                Case "AUT" 'AUSTRIA
                    'Caso 1. Si mayor de 8 digitos el último será el dig
                    If strcadAux.Length > 8 Then
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 1, 1))
                        strcadAux = strcadAux.Substring(0, strcadAux.Length - 1)
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)

                    Else
                        'Caso 2. Solo el número
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)
                        'El digito es el primer caracter de la segunda cadena
                        If ultimaPos >= 1 AndAlso Not alineasSep(1) Is Nothing AndAlso alineasSep(1).Length > 0 Then
                            _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1).Substring(0, 1))
                        End If
                    End If

                Case "SWE" 'SUECIA
                    'Con que hay una linea leida de datos ICAO se da la información correcta

                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)
                    ' The check digit is the last character of piece 1, whatever its length.
                    If ultimaPos >= 1 Then
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1).Substring(alineasSep(1).Length - 1, 1))
                    End If

                ' The number is the first 9 characters and the check digit the tenth, taken
                ' without digit correction. The first character is letter-corrected and "Ó"
                ' becomes "6".
                Case "NLD" 'HOLANDA
                    'La primera cadena es la más fiable
                    If strcadAux.Length >= 9 Then
                        _DNI.NumerDocumentoOCRB = Left(strcadAux, 9)
                        If strcadAux.Length >= 10 Then
                            _DNI.DigitoControl1NumDocOCRB = strcadAux.Substring(9, 1)
                        End If
                    Else
                        _DNI.NumerDocumentoOCRB = strcadAux
                    End If
                    'el primer caracter es una letra
                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.NumerDocumentoOCRB.Substring(0, 1)) & _
                        _DNI.NumerDocumentoOCRB.Substring(1, _DNI.NumerDocumentoOCRB.Length - 1)

                    _DNI.NumerDocumentoOCRB = _DNI.NumerDocumentoOCRB.Replace("Ó", "6")

                Case "ESP" 'ESPAÑA los numeros y la letra final
                    ' Over 10 characters, the last 10 are used: "A512345678Z" becomes
                    ' "512345678Z", with check "5" and number "12345678Z". Otherwise the last
                    ' character is the check digit and the one before it the final letter:
                    ' "12345678Z5" gives "12345678Z" and "5".
                    If strcadAux.Length > 10 Then
                        strcadAux = Right(strcadAux, 10)
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Left(strcadAux, 1))
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(1, 8)) & _
                            ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(9, 1))
                    Else
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(strcadAux, 1))
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(0, strcadAux.Length - 2)) & _
                            ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(strcadAux.Length - 2, 1))
                    End If

                ' One letter then seven digits; with more than 8 characters the last is first
                ' taken as the check digit, but a non-empty piece 1 then overrides it with its own
                ' last character.
                Case "CHE" 'Suiza, solo hay que ver si da 8 de numero completo o con numeros al principio
                    'Siempre la primera letra y despues 7 números
                    If strcadAux.Length > 8 Then
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 1, 1))
                        strcadAux = strcadAux.Substring(0, strcadAux.Length - 1)
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(0, 1)) & _
                               ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(1, 7))
                    ElseIf strcadAux.Length = 8 Then
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(0, 1)) & _
                            ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(1, 7))
                    Else
                        _DNI.NumerDocumentoOCRB = strcadAux
                    End If

                    If ultimaPos >= 1 AndAlso Not String.IsNullOrEmpty(alineasSep(1)) Then
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1).Substring(alineasSep(1).Length - 1, 1))
                    End If


                Case "ITA" 'italia. Dos Letras, 7 números, dos Letras
                    ' The Italian 2016 back has two letters, five digits and two letters before
                    ' the check digit; the older front has seven digits and two letters. Each sets
                    ' its own type letters, and any other Italian face keeps piece 0 as read.
                    If _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.IDItalia2016CaraB OrElse _
                        _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.IDItalia2016CaraB Then
                        If strcadAux.Length > 9 Then
                            _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 1, 1))
                            strcadAux = strcadAux.Substring(0, strcadAux.Length - 1)
                            _DNI.NumerDocumentoOCRB = _
                                ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(0, 2)) & _
                                ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(2, 5)) & _
                                ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(7, 2))
                        Else
                            _DNI.NumerDocumentoOCRB = strcadAux
                        End If
                        _DNI.LetrasTipoDocumentoMRZ = "C"

                    ElseIf _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.IDItaliaCaraA OrElse _
                        _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.IDItaliaCaraA Then
                        If strcadAux.Length > 9 Then
                            _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 1, 1))
                            strcadAux = strcadAux.Substring(0, strcadAux.Length - 1)
                            _DNI.NumerDocumentoOCRB = _
                                ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(0, 7)) & _
                                ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(7, 2))
                        Else
                            _DNI.NumerDocumentoOCRB = strcadAux
                        End If
                        _DNI.LetrasTipoDocumentoMRZ = "CI"
                    Else
                        If ultimaPos >= 1 AndAlso Not String.IsNullOrEmpty(alineasSep(1)) Then
                            _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1).Substring(alineasSep(1).Length - 1, 1))
                        End If
                        _DNI.NumerDocumentoOCRB = strcadAux
                    End If

                Case "LUX" 'Luxemburgo, Dos Letras y 7 números
                    ' Luxembourg 2014 back: over 10 characters gives number 0–8 and check at 9. At
                    ' 16 or more, the last 6 characters are also taken as the issue date and
                    ' reformatted by DarFormatoFeccha. The type is forced to "ID".
                    If _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.IDLuxemburgo2014CaraB OrElse
                        _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.IDLuxemburgo2014CaraB Then
                        If strcadAux.Length > 10 Then
                            _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(9, 1))
                            _DNI.NumerDocumentoOCRB = strcadAux.Substring(0, 9)
                            If strcadAux.Length >= 16 Then
                                _DNI.FechaExpedicion = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 6, 6))
                                _DNI.FechaExpedicion = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaExpedicion, True)
                            End If
                        Else
                            _DNI.NumerDocumentoOCRB = strcadAux
                        End If
                        _DNI.LetrasTipoDocumentoMRZ = "ID"

                    ElseIf _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.IDLuxemburgoCaraB OrElse
                        _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.IDLuxemburgoCaraB Then
                        If strcadAux.Length > 9 Then
                            _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(strcadAux.Length - 1, 1))
                            strcadAux = strcadAux.Substring(0, strcadAux.Length - 1)
                            _DNI.NumerDocumentoOCRB = _
                                ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(0, 7)) & _
                                ModFuncionesCadenas.ArreglarPosibleLetras(strcadAux.Substring(7, 2))
                        Else
                            _DNI.NumerDocumentoOCRB = strcadAux
                        End If
                        _DNI.LetrasTipoDocumentoMRZ = "CI"
                    Else
                        If ultimaPos >= 1 AndAlso Not String.IsNullOrEmpty(alineasSep(1)) Then
                            _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1).Substring(alineasSep(1).Length - 1, 1))
                        End If
                        _DNI.NumerDocumentoOCRB = strcadAux
                    End If


                Case "PRY" 'Paraguay hasta 7 números sin separador
                    'El digito de control viene en la segunda cadena

                    If ultimaPos >= 1 Then
                        ' The whole of piece 1, not a single character, is digit-corrected and
                        ' stored as the check digit.
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1))
                    End If

                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)

                Case "LVA" 'Letonia suele proporcionar 9 caracteres y el digito de control en la posicion 10

                    ' The check digit sits at index 10 and the number is the first 9 characters,
                    ' so index 9 is skipped; shorter pieces are kept whole.
                    If strcadAux.Length >= 11 Then
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(10, 1))
                    End If

                    If strcadAux.Length >= 9 Then
                        _DNI.NumerDocumentoOCRB = strcadAux.Substring(0, 9)
                    Else
                        _DNI.NumerDocumentoOCRB = strcadAux
                    End If

                Case "GTM" 'Guatemala, solo llevan números y el dig en el CUI 15
                    ' The number is the first 14 characters and the check digit index 15, so index
                    ' 14 is in neither field.
                    If strcadAux.Length >= 16 Then
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(15, 1))
                    End If
                    If strcadAux.Length >= 14 Then
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(0, 14))
                    Else
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)
                    End If

                Case "CHL" 'Chile. Solo números y el digio de control en la posición 10
                    ' With 10 or more characters the tenth is the check digit; otherwise the check
                    ' digit is the first character of piece 1.
                    If strcadAux.Length >= 10 Then
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(9, 1))
                        strcadAux = strcadAux.Substring(0, 9)
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)
                    Else
                        _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux)
                        If ultimaPos >= 1 AndAlso Not alineasSep(1) Is Nothing AndAlso alineasSep(1).Length > 0 Then
                            _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1).Substring(0, 1))
                        End If
                    End If


                Case Else
                    ' Unknown issuers keep piece 0 as the number and take the last character of
                    ' piece 1 as the check digit when it exists.
                    If ultimaPos >= 1 AndAlso Not String.IsNullOrEmpty(alineasSep(1)) Then
                        _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(alineasSep(1).Substring(alineasSep(1).Length - 1, 1))
                    End If
                    _DNI.NumerDocumentoOCRB = strcadAux
            End Select

        End If

        iSeparadorPrimer = strcadAux.IndexOf("<")

        ' The pass below needs a "<" after the first character of strcadAux; otherwise the method
        ' returns False, and the number and check digit written above stay in _DNI.
        If iSeparadorPrimer <= 0 Then
            Return False
        ElseIf iSeparadorPrimer >= strcadAux.Length Then
            Return False
        End If

        'Esto no intervine en la condición principal
        iSeparadorSegu = strcadAux.IndexOf("<", iSeparadorPrimer + 1)

        If iSeparadorSegu <= 0 Then
            Return False
        End If

        If iSeparadorPrimer + 1 = iSeparadorSegu AndAlso iSeparadorPrimer < 10 Then
            'Si los dos separadores estan juntos el codigo de pais es de una sola letra

            _DNI.CodigoPaisCaraA = strcadAux.Substring(2, 1)
            _DNI.CodigoPaisCaraA = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.CodigoPaisCaraA)
            'Buscamos el tercer separador
            ultimaPos = strcadAux.IndexOf("<", iSeparadorSegu + 1)
            If ultimaPos <= 0 Then
                Return False
            End If

            'Nos quedamos con lo que hay entre el segundo y el tercer separador
            strcadAux = strcadAux.Substring(iSeparadorSegu + 1, ultimaPos - iSeparadorSegu - 1)

            'Daremos nacionallidad por sentado
            Me.DedicirCodigoPaisEmisor()
            Me.DedicirCodigoPaisNacionalidad()
            Me.DedicirCodigoPaisEmisorNacionalidad()


        '2. Si conserva el código pais, el dig de control estará justo delante del primer separador
        ElseIf iSeparadorSegu - iSeparadorPrimer < 6 AndAlso iSeparadorSegu - iSeparadorPrimer > 1 Then
            _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(iSeparadorPrimer - 1, 1))

            _DNI.CodigoPaisCaraA = strcadAux.Substring(2, 3)
            _DNI.CodigoPaisCaraA = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.CodigoPaisCaraA)
            If iSeparadorSegu - iSeparadorPrimer > 1 Then
                strcadAux = strcadAux.Substring(5, iSeparadorSegu - 5)
            Else
                'En este caso, el código de país tiene al lado el número del documento
                strcadAux = strcadAux.Substring(5, iSeparadorPrimer - 6)
            End If
            Me.DedicirCodigoPaisEmisor()
            Me.DedicirCodigoPaisNacionalidad()
            Me.DedicirCodigoPaisEmisorNacionalidad()


        Else
            'Hay veces que la primera linea comienza con un s al principio y luego hay pais a dos letras
            ultimaPos = strcadAux.IndexOf("<", iSeparadorSegu + 1)

            If iSeparadorPrimer < 3 AndAlso iSeparadorSegu >= 12 AndAlso ultimaPos > 17 AndAlso ultimaPos < 22 Then
                _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(ultimaPos - 1, 1))
                _DNI.CodigoPaisCaraA = strcadAux.Substring(iSeparadorPrimer + 1, 3)
                _DNI.CodigoPaisCaraA = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.CodigoPaisCaraA)
                strcadAux = strcadAux.Substring(iSeparadorSegu + 1, ultimaPos - iSeparadorSegu - 2)

            ElseIf iSeparadorSegu - iSeparadorPrimer = 1 AndAlso iSeparadorSegu >= 12 AndAlso ultimaPos < 16 Then
                _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(ultimaPos + 11, 1))
                _DNI.CodigoPaisCaraA = strcadAux.Substring(2, 3)
                _DNI.CodigoPaisCaraA = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.CodigoPaisCaraA)
                strcadAux = strcadAux.Substring(ultimaPos + 1, 8)

            ElseIf iSeparadorSegu - iSeparadorPrimer = 1 AndAlso ultimaPos - iSeparadorSegu = 1 AndAlso ultimaPos > 16 Then
                _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(iSeparadorPrimer - 1, 1))
                _DNI.CodigoPaisCaraA = strcadAux.Substring(2, 3)
                _DNI.CodigoPaisCaraA = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.CodigoPaisCaraA)
                strcadAux = strcadAux.Substring(5, iSeparadorPrimer - 6)
            Else 'Caso genérico
                _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(strcadAux.Substring(iSeparadorSegu - 1, 1))
                strcadAux = strcadAux.Substring(iSeparadorPrimer + 1, iSeparadorSegu - iSeparadorPrimer - 2)

                _DNI.CodigoPaisCaraA = strcadAux.Substring(0, 3)
                _DNI.CodigoPaisCaraA = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.CodigoPaisCaraA)
                strcadAux = strcadAux.Substring(3, strcadAux.Length - 3)
            End If

            Me.DedicirCodigoPaisEmisor()
            Me.DedicirCodigoPaisNacionalidad()
            Me.DedicirCodigoPaisEmisorNacionalidad()


        End If
        bResultado = True

        Return bResultado
    End Function

    ''' <summary>
    ''' Accepts lines over 8 characters that are not numeric and contain one of the listed
    ''' spellings, including OCR misreadings of the same words; every other line gives False.
    ''' </summary>
    Private Function EsLineaMotivoExpedicion(ByVal strcad As String) As Boolean
        Dim bResultado As Boolean = False
        If strcad.Length > 8 AndAlso Not IsNumeric(strcad) Then
            If strcad.IndexOf("RESIDENCIA") >= 0 OrElse strcad.IndexOf("RESDENCIA") >= 0 OrElse strcad.IndexOf("TRABAJO") >= 0 Then
                bResultado = True
            ElseIf strcad.IndexOf("RESDEN") >= 0 OrElse strcad.IndexOf("RESDENCIA") >= 0 OrElse _
                strcad.IndexOf("RESIDENCUX") >= 0 OrElse strcad.IndexOf("RESIQENCIA") >= 0 OrElse _
                strcad.IndexOf("REQDENQA") >= 0 Then
                bResultado = True
            End If
        End If

        Return bResultado
    End Function

    ''' <summary>
    ''' Splits a nationality-and-birth-date line on spaces. Any non-empty input returns True,
    ''' because the False set in the one-token branch is overwritten before the return.
    ''' </summary>
    Private Function AsignarNacionalidadyFecNac_NIE(ByVal strcad As String) As Boolean

        Dim bResultado As Boolean = False
        Dim arr() As String = Nothing
        Dim filas As Integer = 0

        If String.IsNullOrEmpty(strcad) Then Return bResultado

        arr = strcad.Split(" ")

        ' One token: digits only is the date; letters only is the nation; a mixed token over 8
        ' characters gives its last 8 as the date and the rest as the nation. Anything else writes
        ' neither field.
        If arr.Length = 1 Then
            bResultado = False
            If IsNumeric(arr(0)) Then
                _DNI.FechaNacimientoCaraA = arr(0).Trim
            ElseIf ModFuncionesCadenas.EsCadenaSoloLetras(arr(0)) Then
                _DNI.Nacion = arr(0)
            ElseIf arr(0).Length > 8 Then
                _DNI.Nacion = arr(0).Substring(0, arr(0).Length - 8)
                _DNI.FechaNacimientoCaraA = arr(0).Substring(arr(0).Length - 8, 8)
            End If
        ElseIf arr.Length = 2 Then
            _DNI.Nacion = arr(0).Trim
            _DNI.FechaNacimientoCaraA = arr(1).Trim
        Else
            ' Three or more tokens: words up to the first numeric token form the nation and the
            ' rest are joined without spaces into the date. "REINO UNIDO 01 01 1980" stops at
            ' index 2, giving "REINO UNIDO" and "01011980". With no numeric token, only the last
            ' token is the date.
            Dim strcNac As String = ""
            Dim strcFecha As String = ""
            For filas = 0 To arr.GetUpperBound(0)
                If filas = arr.GetUpperBound(0) Then
                    strcFecha = arr(filas)
                Else
                    If IsNumeric(arr(filas)) Then
                        Exit For
                    End If
                    strcNac = strcNac & " " & arr(filas)
                End If
            Next
            If filas < arr.GetUpperBound(0) Then
                For n As Integer = filas To arr.GetUpperBound(0)
                    strcFecha = strcFecha & arr(n)
                Next
            End If
            _DNI.Nacion = strcNac.Trim
            _DNI.FechaNacimientoCaraA = strcFecha.Trim
        End If
        ' The correctors run on every branch, so a Nacion or birth date left by an earlier call is
        ' reprocessed even when this line supplied neither.
        _DNI.Nacion = ModFuncionesCadenas.ArreglarPosibleLetras(_DNI.Nacion)

        _DNI.FechaNacimientoCaraA = ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.FechaNacimientoCaraA)
        bResultado = True

        Return bResultado
    End Function
    ''' <summary>
    ''' Province line: any non-empty input returns True. Only the first two branches trim the
    ''' result; the last keeps surrounding spaces.
    ''' </summary>
    Private Function AsignarProvincia_NIECaraA(ByVal strcad As String) As Boolean

        Dim bResultado As Boolean = False

        If String.IsNullOrEmpty(strcad) Then Return bResultado

        ' "IXESP" is removed wherever it appears, and so is a leading "IXESF".
        If strcad.IndexOf("IXESP") >= 0 Then
            _DNI.Provincia = strcad.Replace("IXESP", "").Trim
        Else
            If strcad.IndexOf("IXESF") = 0 Then
                'Puede venir equivocado IXESF y no IXESP
                _DNI.Provincia = strcad.Replace("IXESF", "").Trim
            Else
                _DNI.Provincia = strcad.Replace("IXESF", "")
            End If
        End If

        bResultado = True
        Return bResultado
    End Function

    ''' <summary>
    ''' Expiry date and sex, read in two modes. Without bObtenerNie, sex is the last two characters
    ''' and the date comes from ObtenerFechaNacDniCarB, falling back to the 8 characters after the
    ''' first space. With it, at least four space-separated tokens are needed. In both modes the
    ''' results overwrite FechaCaducidad and SexoCaraB, with empty strings when nothing was found.
    ''' </summary>
    Private Function AsignarFechaCadySexo_NIECaraA(ByVal strcad As String, ByVal bObtenerNie As Boolean) As Boolean
        'Prodria venir en la misma linea o en dos
        Dim bResultado As Boolean = False

        Dim strfec As String = ""
        Dim strSexo As String = ""

        Dim arr() As String = Nothing

        If String.IsNullOrEmpty(strcad) Then Return bResultado
        If Not bObtenerNie Then

            strSexo = strcad.Substring(strcad.Length - 2, 2)
            strfec = ModExpresionesRegulares.ObtenerFechaNacDniCarB(strcad)
            If strfec = "" Then
                Dim Separador As Integer = strcad.IndexOf(" ")
                ' The fallback needs more than 8 characters after the first space, so the
                ' 8-character slice always fits.
                If Separador > 0 And strcad.Length - Separador > 8 Then
                    strfec = strcad.Substring(Separador + 1, 8).Trim
                End If
            End If
        Else
            arr = strcad.Split(" ")
            ' "X 1234567 L 01012030 M" gives sex "M", date "01012030", and appends "X1234567" to
            ' NumerDocumentoCaraA. The token at upper bound minus 2 ("L") is skipped, and the
            ' number is appended to any earlier value, not replaced.
            If arr.Length >= 4 Then
                strSexo = arr(arr.GetUpperBound(0))
                strfec = arr(arr.GetUpperBound(0) - 1)
                For n As Integer = 0 To arr.GetUpperBound(0) - 3
                    _DNI.NumerDocumentoCaraA = _DNI.NumerDocumentoCaraA & arr(n)
                Next
            End If
        End If
        'Para ambos casos
        _DNI.FechaCaducidad = ModFuncionesCadenas.ArreglarPosibleNumero(strfec.Trim)
        _DNI.SexoCaraB = strSexo.Trim
        bResultado = True
        Return bResultado

    End Function
    ''' <summary>
    ''' Nationality from the second-row code CodigoPaisOCRB. Confidence is reset to 0 first, so an
    ''' empty code leaves CodigoPais unchanged at confidence 0. Codes shorter than 3 go through
    ''' prefix rules, the issuing country, or a same-prefix dictionary correction; full codes are
    ''' checked against the dictionary, then corrected by ObtenerCorreccion.
    ''' </summary>
    Private Sub DedicirCodigoPaisNacionalidad()
        'Es la que sera verificada legalmente en el Extranjero
        Dim diDatoAux As String = ""
        Dim diDatoCompl As String = ""
        _DNI.CodigoPaisConfianza = 0

        If Not String.IsNullOrEmpty(_DNI.CodigoPaisOCRB) Then

            If _DNI.CodigoPaisOCRB.Length < 3 Then
                ' "D" as first character or an "SI" prefix is accepted outright with confidence
                ' 100 and a fixed nation name, skipping the issuing-country comparison.
                If _DNI.CodigoPaisOCRB.Substring(0, 1) = "D" Then
                    _DNI.CodigoPais = "DEU"
                    _DNI.Nacion = "ALEMANIA"
                    _DNI.CodigoPaisConfianza = 100
                    Exit Sub
                ElseIf _DNI.CodigoPaisOCRB.StartsWith("SI") Then
                    _DNI.CodigoPais = "SVN"
                    _DNI.Nacion = "ESLOVENIA"
                    _DNI.CodigoPaisConfianza = 100
                    Exit Sub
                End If
                ' A short code contained in the issuing country, such as "ES" inside "ESP", adopts
                ' the issuing country at confidence 70; otherwise a dictionary correction sharing
                ' the same start is tried, and with none the raw code is kept at 0.
                If Not String.IsNullOrEmpty(_DNI.CodigoPaisEmisor) AndAlso _DNI.CodigoPaisEmisor.Contains(_DNI.CodigoPaisOCRB) Then
                    _DNI.CodigoPais = _DNI.CodigoPaisEmisor
                    _DNI.CodigoPaisConfianza = 70
                Else
                    diDatoAux = Diccionarios.Trigramas.PrimeraCorreccionProbableConMismoPrincipio(_DNI.CodigoPaisOCRB)
                    If String.IsNullOrEmpty(diDatoAux) Then
                        _DNI.CodigoPais = _DNI.CodigoPaisOCRB
                        _DNI.CodigoPaisConfianza = 0
                        Exit Sub
                    Else
                        _DNI.CodigoPais = diDatoAux
                    End If
                End If

                ' A found nation name confirms the code at 70. Without a name, the code stays at
                ' the confidence it already had: 70 after the issuing-country match, 0 after a
                ' dictionary correction.
                diDatoAux = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                If Not String.IsNullOrEmpty(diDatoAux) Then
                    _DNI.CodigoPaisConfianza = 70
                    _DNI.Nacion = diDatoAux
                    Exit Sub
                End If
            Else
                ' A three-character code with "<" counts as Slovenia when it is "SI<" or either
                ' face is the Slovenian back.
                If _DNI.CodigoPaisOCRB.Contains("<") Then
                    If _DNI.CodigoPaisOCRB = "SI<" OrElse _
                        _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.IDEsloveniaCaraB OrElse _
                        _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.IDEsloveniaCaraB Then
                        _DNI.CodigoPais = "SVN"
                        _DNI.Nacion = "ESLOVENIA"
                        _DNI.CodigoPaisConfianza = 100
                        Exit Sub
                    End If
                End If

                ' A known dictionary key gets confidence 100; if no nation name exists for it, the
                ' code falls through to the correction step, which can replace it at 90.
                If Diccionarios.Trigramas.ExisteClave(_DNI.CodigoPaisOCRB) Then
                    _DNI.CodigoPais = _DNI.CodigoPaisOCRB
                    _DNI.CodigoPaisConfianza = 100
                    diDatoAux = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                    If Not String.IsNullOrEmpty(diDatoAux) Then
                        _DNI.CodigoPaisConfianza = 100
                        _DNI.Nacion = diDatoAux
                        Exit Sub
                    End If
                End If

                If Not IsNumeric(_DNI.CodigoPaisOCRB) Then
                    ' Numeric codes are never corrected. A correction sets confidence 90 and
                    ' copies the looked-up name even if that name is empty; with no correction,
                    ' CodigoPais keeps any older value at confidence 0.
                    diDatoCompl = Diccionarios.Trigramas.ObtenerCorreccion(_DNI.CodigoPaisOCRB)

                    If Not String.IsNullOrEmpty(diDatoCompl) Then
                        _DNI.CodigoPais = diDatoCompl
                        _DNI.CodigoPaisConfianza = 90

                        diDatoAux = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPais)
                        _DNI.Nacion = diDatoAux
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fallback for a second row with no "&lt;", chosen by length alone. A 31-character row carries
    ''' one extra character after the sex, so expiry starts at 9 and nationality at 16. Any other
    ''' length over 18 uses standard positions; 18 or fewer writes nothing and returns False.
    ''' </summary>
    Private Function AsignarSegundaLineaICAOExtranjSinSeparador(ByVal STRCAD As String) As Boolean
        Dim bResultado As Boolean = False
        Dim itamLinea As Integer = 0

        If String.IsNullOrEmpty(STRCAD) Then Return bResultado

        If Not String.IsNullOrEmpty(glProcesarMRZ.SegundaLineaMRZ) AndAlso glProcesarMRZ.SegundaLineaMRZ.Length = 30 Then
            If STRCAD.Length = 30 Then glProcesarMRZ.SegundaLineaMRZ = STRCAD
        Else
            glProcesarMRZ.SegundaLineaMRZ = STRCAD
        End If


        itamLinea = STRCAD.Length
        Select Case itamLinea
            Case 31
                _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(9, 6))
                _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(15, 1))
                _DNI.CodigoPaisOCRB = STRCAD.Substring(16, 3)
                _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
                bResultado = True
            Case Is > 18
                _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 6))
                _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(6, 1))
                _DNI.SexoOCRB = STRCAD.Substring(7, 1)
                _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(8, 6))
                _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(14, 1))
                _DNI.CodigoPaisOCRB = STRCAD.Substring(15, 3)
                _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(Right(STRCAD, 1))
                bResultado = True
        End Select

        Return bResultado

    End Function

    ''' <summary>
    ''' Counts rows with any "&lt;", or rows of 27 to 31 characters (spaces removed) containing
    ''' "BEL" or "BGR". Unlike NumeroLineasIcaoLimpias, it applies no character cleaning, has no
    ''' minimum length and has no special rule for row 1.
    ''' </summary>
    Public Function NumeroLineasIcao(pArrOCR() As String) As Integer
        Dim itemp As Integer = 0
        Dim strcad2 As String = ""

        For n As Integer = 0 To pArrOCR.GetUpperBound(0)
            strcad2 = pArrOCR(n).Replace(" ", "")
            If strcad2.IndexOf("<") >= 0 Then
                itemp = itemp + 1
            ElseIf strcad2.Length >= 27 AndAlso strcad2.Length <= 31 AndAlso (strcad2.IndexOf("BEL") >= 0 OrElse strcad2.IndexOf("BGR") >= 0) Then
                itemp = itemp + 1
            End If
        Next
        Return itemp
    End Function

    ''' <summary>
    ''' Counts rows that look like zone lines after LimpiarCaracteresRaros and space removal; null
    ''' results are skipped. A row counts once even when more than one test matches.
    ''' </summary>
    Public Function NumeroLineasIcaoLimpias(pArrOCR() As String) As Integer
        Dim itemp As Integer = 0
        Dim strcad2 As String = ""

        Dim n As Integer = 0
        Do While n <= pArrOCR.GetUpperBound(0)
            strcad2 = ModFuncionesCadenas.LimpiarCaracteresRaros(pArrOCR(n))
            If IsNothing(strcad2) Then
                n = n + 1
                Continue Do
            End If
            strcad2 = strcad2.Replace(" ", "")

            ' The first test needs "<<" and at least 6 characters. The second accepts 27 to 31
            ' characters containing "BEL" or "BGR" even without filler.
            If (Not String.IsNullOrEmpty(strcad2) AndAlso strcad2.IndexOf("<<") >= 0 AndAlso strcad2.Length >= 6) OrElse
                (strcad2.Length >= 27 AndAlso strcad2.Length <= 31 AndAlso (strcad2.IndexOf("BEL") >= 0 OrElse strcad2.IndexOf("BGR") >= 0)) Then
                itemp = itemp + 1
            ElseIf Not String.IsNullOrEmpty(strcad2) AndAlso n = 1 AndAlso strcad2.Length = 30 Then
                'En algunos DNI antiguos que sólo tienen dos lineas ICAO de 30 caracteres
                itemp = itemp + 1
            End If

            n = n + 1
        Loop

        Return itemp
    End Function

    ''' <summary>
    ''' First row of a two-row 36-character zone: type, issuing country, then the name. The country
    ''' code goes to CodigoPaisCaraA and the three deciders run before the name part is handed to
    ''' AsignarTerceraLineaICaODniB, whose result is returned.
    ''' </summary>
    Private Function AsignarPrimeraLineaICaO_DosLineas(ByVal strcad As String) As Boolean

        Dim bResultado As Boolean = False

        Dim strcaCodpais As String = ""
        Dim strNtd As String = ""

        ' Strings under 7 characters are rejected before anything is stored, so the shortest cut
        ' below still fits.
        If String.IsNullOrEmpty(strcad) OrElse strcad.Length < 7 Then Return bResultado

        ' This keep rule tests for 36 characters, so a 30-character row stored by
        ' AsignarPrimeraLineaICAO_Extranejro never blocks a two-row zone line.
        If Not String.IsNullOrEmpty(glProcesarMRZ.PrimeraLineaMRZ) AndAlso glProcesarMRZ.PrimeraLineaMRZ.Length = 36 Then
            If strcad.Length = 36 Then glProcesarMRZ.PrimeraLineaMRZ = strcad
        Else
            glProcesarMRZ.PrimeraLineaMRZ = strcad
        End If
        ' MRZDosLineas is set on every accepted call and is not reset anywhere in this class.
        glProcesarMRZ.MRZDosLineas = True

        ' A leading "<" means the type letters were lost: the country is characters 1–3 and the
        ' name starts at 4, with spaces left in place.
        If strcad.StartsWith("<") Then
            strcaCodpais = strcad.Substring(1, 3)
            strNtd = strcad.Substring(4, strcad.Length - 4)
        Else

            strcad = strcad.Replace(" ", "").Trim
            Dim sepNombre As Integer = strcad.IndexOf("<")

            ' A "<" before index 3 (or none, giving -1) puts the country right after it:
            ' "I<UTOAAA<<BBB" gives country "UTO" and name "AAA<<BBB".
            If sepNombre < 3 Then
                strcaCodpais = strcad.Substring(sepNombre + 1, 3)
                strNtd = strcad.Substring(sepNombre + 4, strcad.Length - sepNombre - 4)
            ElseIf sepNombre = 3 Then
                'Ej. IDD e IDO son Alemania
                If strcad.Substring(0, 3) = "IDD" OrElse strcad.Substring(0, 3) = "IDO" OrElse
                    strcad.Substring(0, 3) = "1DO" OrElse strcad.Substring(0, 3) = "1D0" OrElse strcad.Substring(0, 3) = "100" OrElse
                    strcad.Substring(0, 3) = "I00" OrElse
                    strcad.Substring(0, 3) = "1UB" Then
                    ' A "<" at 3 after one of the listed three-character prefixes maps the country
                    ' to "D"; otherwise the single character at 2 is used. The name starts two
                    ' past the "<", so "IDD<<AAA<<BBB" gives "AAA<<BBB".
                    strcaCodpais = "D"
                Else
                    strcaCodpais = strcad.Substring(2, 1)
                End If
                strNtd = strcad.Substring(sepNombre + 2, strcad.Length - sepNombre - 2)
            ElseIf sepNombre > 7 Then
                ' With the first "<" at 7 or later, the country is characters 2–4 and the name
                ' follows at 5: "IDFRAAAA<<BBB" gives "FRA" and "AAA<<BBB"; offsets 4 to 6 instead
                ' shift both one place right.
                strcaCodpais = strcad.Substring(2, 3)
                strNtd = strcad.Substring(5, strcad.Length - 5)
            ElseIf sepNombre = 7 Then
                strcaCodpais = strcad.Substring(2, 3)
                strNtd = strcad.Substring(5, strcad.Length - 5)
            Else
                strcaCodpais = strcad.Substring(3, 3)
                strNtd = strcad.Substring(6, strcad.Length - 6)
            End If

        End If

        _DNI.CodigoPaisCaraA = strcaCodpais

        DedicirCodigoPaisEmisor()
        DedicirCodigoPaisNacionalidad()
        DedicirCodigoPaisEmisorNacionalidad()

        bResultado = AsignarTerceraLineaICaODniB(strNtd)

        Return bResultado

    End Function
    ''' <summary>
    ''' Parses a two-row 36-character zone. With more than two ICAO rows it scans bottom up,
    ''' treating the lowest "&lt;" row as the second zone line and the rows above it as the first.
    ''' Otherwise it scans top down for the first row with "&lt;&lt;". ErrorProcesar is returned
    ''' only when no starting row is found.
    ''' </summary>
    Function ObtenerDatos_DosLineasICAO(ByVal arrOCRLimp() As String) As Resultado

        Dim oResultado As New Resultado
        Dim strcad As String = ""

        oResultado.Codigo = EResultado.Correcto

        Dim bDosSeparades As Boolean = False

        'inicializamos variables
        Dim n As Integer = 0
        Dim col As New Collection
        Dim iControl As Integer = 0


        Try
            'Obtenemos las lineas de arriba abajo y las invertimos luego al obtener
            'el array invertido
            If Me.NumeroLineasIcaoLimpias(arrOCRLimp) > 2 Then 'Si hay Tres lineas Icao, los datos del titular (A) podrían estar mal leidos
                n = arrOCRLimp.GetUpperBound(0)
                Do While n >= 0

                    strcad = Trim(arrOCRLimp(n))
                    'El control de estado hace que a la ultima linea icao solo lea dos y no continue iterando
                    If iControl = 0 And strcad.IndexOf("<") >= 0 AndAlso strcad.Length >= 6 Then
                        iControl = 1
                        bDosSeparades = True
                        If n - 1 >= 0 Then
                            If arrOCRLimp(n - 1).IndexOf("<") >= 0 Then

                                If n - 2 >= 0 Then
                                    ' When the two rows above fit in 36 characters together, they
                                    ' are joined lower row first, then upper, into one first line;
                                    ' otherwise only the row directly above is used.
                                    If arrOCRLimp(n - 2).IndexOf("<") >= 0 AndAlso arrOCRLimp(n - 2).Length + arrOCRLimp(n - 1).Length <= 36 Then
                                        Me.AsignarPrimeraLineaICaO_DosLineas(arrOCRLimp(n - 1) & arrOCRLimp(n - 2))
                                        n = n - 2
                                        iControl = 2
                                    Else
                                        Me.AsignarPrimeraLineaICaO_DosLineas(arrOCRLimp(n - 1))
                                        n = n - 1
                                        iControl = 2
                                    End If

                                Else
                                    'si no tiene una linea de encima seleccionaremos la única linea icao
                                    Me.AsignarPrimeraLineaICaO_DosLineas(arrOCRLimp(n - 1))
                                    n = n - 1
                                    iControl = 2

                                End If
                            End If
                        End If
                    End If

                    'Obtenemos la segunda en el mismo numero de iteraciones
                    If iControl > 0 Then
                        ' The bottom row is parsed as the second line in the same pass. If no row
                        ' above had a "<", iControl stays 1, and each higher row is then also
                        ' parsed as a second line, the last one overwriting the rest.
                        Me.AsignarSegundaLineaICaO_DosLineas(strcad)
                        If iControl = 2 Then Exit Do
                    End If

                    If Not bDosSeparades Then bDosSeparades = True

                    bDosSeparades = False

                    n = n - 1
                Loop

            Else

                ' El principal problema es que cuando solo hay dos 
                n = 0
                Do While n <= arrOCRLimp.GetUpperBound(0)
                    strcad = Trim(arrOCRLimp(n))
                    ' Top-down search for the first row with "<<" and at least 6 characters, which
                    ' is parsed at once as the first zone line.
                    If iControl = 0 And strcad.IndexOf("<<") >= 0 AndAlso strcad.Length >= 6 Then
                        iControl = 1
                        Me.AsignarPrimeraLineaICaO_DosLineas(strcad)
                        bDosSeparades = True
                        ' En este caso se asignaria en el proximo salto
                        If n + 1 <= arrOCRLimp.GetUpperBound(0) AndAlso arrOCRLimp(n + 1).IndexOf("<") >= 0 Then
                            'Primero buscamos el primer separador, pero puede estar caso dos lineas seguidas
                            If n + 2 <= arrOCRLimp.GetUpperBound(0) Then
                                ' When both following rows contain "<" they are joined lower row
                                ' first, then upper, as the second line. Otherwise only the next
                                ' row is used. Without a following "<" row, iControl stays 1 and
                                ' no later row is parsed.
                                If arrOCRLimp(n + 2).IndexOf("<") >= 0 Then
                                    'Si la linea segunda esta bien leida asignariamos los datos
                                    Me.AsignarSegundaLineaICaO_DosLineas(arrOCRLimp(n + 2) & arrOCRLimp(n + 1))
                                    n = n + 2
                                    iControl = 2
                                Else
                                    Me.AsignarSegundaLineaICaO_DosLineas(arrOCRLimp(n + 1))
                                    n = n + 1
                                    iControl = 2
                                End If
                            Else 'Si no hay una más asignamos la siguiente
                                Me.AsignarSegundaLineaICaO_DosLineas(arrOCRLimp(n + 1))
                                n = n + 1
                                iControl = 2
                            End If
                        End If
                    End If

                    If Not bDosSeparades Then bDosSeparades = True

                    bDosSeparades = False


                    n = n + 1
                Loop

            End If

        Catch ex As Exception

        End Try

        ' iControl stays 0 only when no starting row was found; an exception after a row was found
        ' still returns Correcto.
        If iControl = 0 Then
            oResultado.Codigo = EResultado.ErrorProcesar
        End If
        Return oResultado


    End Function
    ''' <summary>
    ''' Second row of a two-row zone. Spaces become "&lt;", so every field keeps its width, and
    ''' fields are cut by nationality: fixed layouts for "FRA", "DEU" and "ROU", and a shifting
    ''' layout for the rest. Returns True once past the length checks, whatever each branch could
    ''' read.
    ''' </summary>
    Private Function AsignarSegundaLineaICaO_DosLineas(ByVal STRCAD As String) As Boolean

        Dim bResultado As Boolean = False
        Dim iSeparador1CarRelleno As Integer = 0
        Dim iFuncion As Integer = 0
        Dim stcad As String = ""

        If String.IsNullOrEmpty(STRCAD) Then Return False

        ' Same keep rule as the first row, for 36 characters: a stored full row is replaced only
        ' by another full row.
        If Not String.IsNullOrEmpty(glProcesarMRZ.SegundaLineaMRZ) AndAlso glProcesarMRZ.SegundaLineaMRZ.Length = 36 Then
            If STRCAD.Length = 36 Then glProcesarMRZ.SegundaLineaMRZ = STRCAD
        Else
            glProcesarMRZ.SegundaLineaMRZ = STRCAD
        End If
        glProcesarMRZ.MRZDosLineas = True

        ' A leading "I<" or "I " belongs to the first row's layout; removing it keeps the number
        ' at index 0 when the rows were merged.
        If STRCAD.StartsWith("I<") OrElse STRCAD.StartsWith("I ") Then 'Deberia ir solo en la primera pero así se aumentan un poco mas los aciertos
            STRCAD = STRCAD.Substring(2, STRCAD.Length - 2)
        End If

        STRCAD = STRCAD.Replace(" ", "<").Trim
        iSeparador1CarRelleno = STRCAD.IndexOf("<")

        ' Rows with no "<" or under 29 characters are rejected before any fixed position is read,
        ' so the reads up to index 27 below stay within range.
        If iSeparador1CarRelleno = -1 OrElse STRCAD.Length < 29 Then
            Return bResultado
        End If


        ' An over-long row whose first "<" sits at 1 to 3 is cut to its last 35 characters,
        ' dropping a misread prefix.
        If iSeparador1CarRelleno >= 1 AndAlso iSeparador1CarRelleno <= 3 AndAlso STRCAD.Length > 36 Then
            STRCAD = Right(STRCAD, 35)
        End If

        Select Case _DNI.CodigoPais

            Case "FRA" 'Caso francia para la segunda linea quitando el codigo de estado
                'Suele venir el primer separador en 11, 12. si no es un número será el siguiente número del contador
                'y algunas veces la primera letra no es una letra, es un símbolo

                If STRCAD.Length = 35 AndAlso Not IsNumeric(STRCAD.Substring(12, 1)) Then
                    ' A 35-character row with a non-digit at 12 holds an 11-character number,
                    ' check at 11, and given names from 12 up to the first "<"; otherwise the
                    ' number is 12 characters with "/" read as "4" and the check at 12.
                    _DNI.NumerDocumentoOCRB = STRCAD.Substring(0, 11)
                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumerDocumentoOCRB)

                    _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(11, 1)
                    iSeparador1CarRelleno = STRCAD.IndexOf("<")
                    If iSeparador1CarRelleno = -1 Then
                        Return bResultado
                    End If

                    _DNI.NombrePropioCaraOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(12, iSeparador1CarRelleno - 12))
                    stcad = STRCAD.Substring(iSeparador1CarRelleno + 1, STRCAD.Length - 12 - iSeparador1CarRelleno + 3)

                Else
                    _DNI.NumerDocumentoOCRB = STRCAD.Substring(0, 12).Replace("/", "4")
                    _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.NumerDocumentoOCRB)

                    _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(12, 1)
                    iSeparador1CarRelleno = STRCAD.IndexOf("<")
                    If iSeparador1CarRelleno = -1 Then
                        Return bResultado
                    End If

                    ' When the first "<" follows the check digit directly, the name is taken after
                    ' it and its fillers are turned into spaces.
                    If iSeparador1CarRelleno = 13 Then

                        _DNI.NombrePropioCaraOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(iSeparador1CarRelleno + 1, STRCAD.Length - 12 - iSeparador1CarRelleno + 2))
                        _DNI.NombrePropioCaraOCRB = _DNI.NombrePropioCaraOCRB.Replace("<<", " ").Replace("<", " ").Trim

                    Else
                        _DNI.NombrePropioCaraOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(13, iSeparador1CarRelleno - 13))
                        stcad = STRCAD.Substring(iSeparador1CarRelleno + 1, STRCAD.Length - 13 - iSeparador1CarRelleno + 3)
                    End If
                End If

                ' Any extra name text after the first separator is appended to the given name; a
                ' single leftover character is ignored.
                stcad = stcad.Replace("<<", " ").Replace("<", " ").Trim
                If Not String.IsNullOrEmpty(stcad) AndAlso stcad.Length > 1 Then
                    _DNI.NombrePropioCaraOCRB = _DNI.NombrePropioCaraOCRB & " " & ModFuncionesCadenas.ArreglarPosibleLetras(stcad)
                End If

                ' Counted from the end, the birth date is the 6 characters ending three before the
                ' last character, and its check digit follows it. A 37-character line moves both one further left.
                If STRCAD.Length = 37 Then
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(STRCAD.Length - 10, 6))
                Else
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(STRCAD.Length - 9, 6))
                End If
                _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaNacimientoOCRB, True)

                ' For 36 characters, birth is 27–32, its check 33 and sex 34; for 37, birth and
                ' check are the same but sex moves to 35. Sex is the second-to-last character in
                ' both.
                _DNI.SexoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(STRCAD.Length - 2, 1))
                _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(STRCAD.Length - If(STRCAD.Length = 37, 4, 3), 1))

            Case "DEU" 'ALEMANIA
                'El numero de documento son los 9 primeros y el digito de control es el decimo
                'Revisando los numeros desde el final para fecha de nacimiento y caducidad.
                _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(0, 9))
                ' The number is the first 9 characters and the check digit index 9. A "<" there
                ' clears the number and takes the check from index 8; birth and expiry are then
                ' read at 12 and 20, as in the next branch.
                _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(9, 1))
                If _DNI.DigitoControl1NumDocOCRB = "<" Then

                    _DNI.NumerDocumentoOCRB = ""

                    _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(8, 1))

                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(12, 6))
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaNacimientoOCRB, True)
                    _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(18, 1))
                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(20, 6))
                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)

                    _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(26, 1))
                    _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(STRCAD.Length - 1, 1))
                ElseIf STRCAD.Substring(11, 1) = "<" AndAlso STRCAD.Substring(12, 1) <> "<" Then
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(12, 6))
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaNacimientoOCRB, True)
                    _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(18, 1))
                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(20, 6))
                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)
                    _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(26, 1))
                    _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(STRCAD.Length - 1, 1))
                Else
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(13, 6))
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaNacimientoOCRB, True)
                    _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(19, 1))
                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(21, 6))
                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)

                    _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(27, 1))
                    _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(STRCAD.Length - 1, 1))
                End If
                ' The number is kept only if it is all digits, so a misread letter empties it
                ' rather than storing a wrong value.
                If Not ModFuncionesCadenas.EsCadenaSoloNumeros(_DNI.NumerDocumentoOCRB) Then 'Si no son solo numeros significan errores de lectura
                    _DNI.NumerDocumentoOCRB = ""
                End If

            Case "ROU" 'Rumania
                'Dos letras y numeros como numero de documento


                _DNI.NumerDocumentoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(0, 2)) & ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(2, 6))
                ' An 8-character number (two letters, six digits) leaves index 8 unread and the
                ' check at 9. Birth is 13–18, sex 20, expiry 21–26, and the composite check is the
                ' last character.
                _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(9, 1))

                _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(13, 6))
                _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaNacimientoOCRB, True)
                _DNI.digitoControl2FecNacOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(19, 1))

                _DNI.SexoOCRB = ModFuncionesCadenas.ArreglarPosibleLetras(STRCAD.Substring(20, 1))

                _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(21, 6))
                _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.DarFormatoFeccha(_DNI.FechaCaducidadOCRB, True)

                _DNI.digitoControl3FecCadOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(27, 1))
                _DNI.digitoControl4DigConOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(STRCAD.Length - 1, 1))

            Case Else
                'Comprobamos si esta en 0 separadores, 1 separador, 2 separadores
                _DNI.NumerDocumentoOCRB = STRCAD.Substring(0, 9).Replace("<", "")
                _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(9, 1)
                If _DNI.DigitoControl1NumDocOCRB = "<" Then
                    iFuncion = -1
                    _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(10, 1)
                    If _DNI.DigitoControl1NumDocOCRB = "<" Then
                        iFuncion = -2
                        _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(11, 1)
                    End If
                End If

                _DNI.CodigoPaisOCRB = STRCAD.Substring(10 - iFuncion, 3)
                ' A non-numeric check with a non-letter nationality is read as a number one
                ' character shorter: number 0–7, check 8, nationality 9–11, and iFuncion 1 moves
                ' later fields one place left.
                If Not IsNumeric(_DNI.DigitoControl1NumDocOCRB) AndAlso Not ModFuncionesCadenas.EsCadenaSoloLetras(_DNI.CodigoPaisOCRB) Then
                    iFuncion = 1
                    _DNI.NumerDocumentoOCRB = STRCAD.Substring(0, 8).Replace("<", "")
                    _DNI.DigitoControl1NumDocOCRB = STRCAD.Substring(8, 1)
                    _DNI.CodigoPaisOCRB = STRCAD.Substring(9, 3)
                End If

                _DNI.DigitoControl1NumDocOCRB = ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.DigitoControl1NumDocOCRB)

                ' A "<" inside the birth slice widens it to 7 characters with fillers removed and
                ' shifts later fields right; if the result still fails DateTime.TryParse, the
                ' birth date is reread one place further right and the shift grows again.
                If STRCAD.Substring(13 - iFuncion, 6).IndexOf("<") >= 0 Then
                    _DNI.FechaNacimientoOCRB = STRCAD.Substring(13 - iFuncion, 7).Replace("<", "")
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.DarFormatoFeccha(ModFuncionesCadenas.ArreglarPosibleNumero(_DNI.FechaNacimientoOCRB), True)
                    iFuncion = iFuncion - 1
                Else
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.DarFormatoFeccha(ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(13 - iFuncion, 6)), True)
                End If
                Dim nvPrcad As Date
                If Not DateTime.TryParse(_DNI.FechaNacimientoOCRB, nvPrcad) Then
                    _DNI.FechaNacimientoOCRB = ModFuncionesCadenas.DarFormatoFeccha(STRCAD.Substring(14 - iFuncion, 6), True)
                    iFuncion = iFuncion - 1
                End If


                _DNI.SexoOCRB = STRCAD.Substring(20 - iFuncion, 1)
                ' A sex read as "5" is taken as "F".
                _DNI.SexoOCRB = _DNI.SexoOCRB.Replace("5", "F")

                If STRCAD.Substring(21 - iFuncion, 6).IndexOf("<") >= 0 Then
                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.DarFormatoFeccha(ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(21 - iFuncion, 7).Replace("<", "")), True)
                Else
                    _DNI.FechaCaducidadOCRB = ModFuncionesCadenas.DarFormatoFeccha(ModFuncionesCadenas.ArreglarPosibleNumero(STRCAD.Substring(21 - iFuncion, 6)), True)
                End If

                ' The birth and expiry check digits are taken from the last two characters
                ' regardless of the shift, and are stored without the digit corrector.
                _DNI.digitoControl2FecNacOCRB = STRCAD.Substring(STRCAD.Length - 2, 1)
                _DNI.digitoControl3FecCadOCRB = STRCAD.Substring(STRCAD.Length - 1, 1)

        End Select


        Return True


    End Function

    ''' <summary>
    ''' Issuing country from the first-row code CodigoPaisCaraA, with confidence reset to 0 first.
    ''' Short codes follow the nationality rules except that there is no comparison with another
    ''' field. Three-character codes add a "D&lt;" rule and a "SHE" rule for the Swedish back before
    ''' the dictionary and correction steps.
    ''' </summary>
    Private Sub DedicirCodigoPaisEmisor()
        Dim diDatoAux As String = ""
        Dim diDatoCompl As String = ""
        _DNI.CodigoPaisEmisorConfianza = 0

        If Not String.IsNullOrEmpty(_DNI.CodigoPaisCaraA) Then
            If _DNI.CodigoPaisCaraA.Length < 3 Then
                ' "D" as first character or an "SI" prefix gives Germany or Slovenia at confidence
                ' 100; other short codes take the dictionary correction sharing the same start, or
                ' stay raw at 0 when there is none.
                If _DNI.CodigoPaisCaraA.Substring(0, 1) = "D" Then
                    _DNI.CodigoPaisEmisor = "DEU"
                    _DNI.NacionEmisora = "ALEMANIA"
                    _DNI.CodigoPaisEmisorConfianza = 100
                    Exit Sub
                ElseIf _DNI.CodigoPaisCaraA.StartsWith("SI") Then
                    _DNI.CodigoPaisEmisor = "SVN"
                    _DNI.NacionEmisora = "ESLOVENIA"
                    _DNI.CodigoPaisEmisorConfianza = 100
                    Exit Sub
                End If


                diDatoAux = Diccionarios.Trigramas.PrimeraCorreccionProbableConMismoPrincipio(_DNI.CodigoPaisCaraA)
                If String.IsNullOrEmpty(diDatoAux) Then
                    _DNI.CodigoPaisEmisor = _DNI.CodigoPaisCaraA
                    _DNI.CodigoPaisEmisorConfianza = 0
                    Exit Sub
                Else
                    _DNI.CodigoPaisEmisor = diDatoAux
                End If


                ' A found name sets confidence 70. Without one, the corrected code stays at
                ' confidence 0.
                diDatoAux = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPaisEmisor)
                If Not String.IsNullOrEmpty(diDatoAux) Then
                    _DNI.CodigoPaisEmisorConfianza = 70
                    _DNI.NacionEmisora = diDatoAux
                    Exit Sub
                End If
            Else
                If _DNI.CodigoPaisCaraA.StartsWith("D<") Then
                    _DNI.CodigoPaisEmisor = "DEU"
                    _DNI.NacionEmisora = "ALEMANIA"
                    _DNI.CodigoPaisEmisorConfianza = 100
                    Exit Sub
                ElseIf _DNI.CodigoPaisCaraA = "SHE" Then
                    'Error la mayoria
                    If _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.IDSueciaCaraB OrElse
                        _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.IDSueciaCaraB Then
                        _DNI.CodigoPaisEmisor = "SWE"
                        _DNI.NacionEmisora = "SUECIA"
                        _DNI.CodigoPaisEmisorConfianza = 100
                        Exit Sub
                    End If
                End If

                If _DNI.CodigoPaisCaraA.Contains("<") Then
                    If _DNI.CodigoPaisCaraA = "SI<" OrElse
                        _DNI.TipoDeDocumentoReverso = obmezaTipoCarasDocumento.IDEsloveniaCaraB OrElse
                        _DNI.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.IDEsloveniaCaraB Then
                        _DNI.CodigoPaisEmisor = "SVN"
                        _DNI.NacionEmisora = "ESLOVENIA"
                        _DNI.CodigoPaisEmisorConfianza = 100
                        Exit Sub
                    End If
                End If


                ' A dictionary key gets 100. Without a nation name, it falls through to the
                ' correction step, which may replace it at 90. A numeric or uncorrectable code
                ' leaves any earlier CodigoPaisEmisor value at confidence 0.
                If Diccionarios.Trigramas.ExisteClave(_DNI.CodigoPaisCaraA) Then
                    _DNI.CodigoPaisEmisor = _DNI.CodigoPaisCaraA
                    _DNI.CodigoPaisEmisorConfianza = 100
                    diDatoAux = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPaisEmisor)
                    If Not String.IsNullOrEmpty(diDatoAux) Then
                        _DNI.CodigoPaisEmisorConfianza = 100
                        _DNI.NacionEmisora = diDatoAux
                        Exit Sub
                    End If
                End If

                If Not IsNumeric(_DNI.CodigoPaisCaraA) Then
                    diDatoCompl = Diccionarios.Trigramas.ObtenerCorreccion(_DNI.CodigoPaisCaraA)

                    If Not String.IsNullOrEmpty(diDatoCompl) Then
                        _DNI.CodigoPaisEmisor = diDatoCompl
                        _DNI.CodigoPaisEmisorConfianza = 90
                        diDatoAux = Diccionarios.PaisesInformacion.ObtenerNombrePais(_DNI.CodigoPaisEmisor)
                        _DNI.NacionEmisora = diDatoAux
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reconciles nationality and issuing country after both deciders ran. When they differ, the
    ''' side with confidence 0 takes the other side's code and name at confidence 50. Nationality
    ''' "XQZ" at 0 against issuer "ESP" at 100 becomes "ESP" at 50. If both are above 0, or both are
    ''' 0, nothing changes.
    ''' </summary>
    Private Sub DedicirCodigoPaisEmisorNacionalidad()

        If Not String.IsNullOrEmpty(_DNI.CodigoPais) AndAlso Not String.IsNullOrEmpty(_DNI.CodigoPaisEmisor) Then
            If _DNI.CodigoPais = _DNI.CodigoPaisEmisor Then
                Exit Sub
            ElseIf _DNI.CodigoPaisConfianza = 0 AndAlso _DNI.CodigoPaisEmisorConfianza > 0 Then
                _DNI.CodigoPais = _DNI.CodigoPaisEmisor
                _DNI.CodigoPaisConfianza = 50
                _DNI.Nacion = _DNI.NacionEmisora
                Exit Sub
            ElseIf _DNI.CodigoPaisConfianza > 0 AndAlso _DNI.CodigoPaisEmisorConfianza = 0 Then
                _DNI.CodigoPaisEmisor = _DNI.CodigoPais
                _DNI.CodigoPaisEmisorConfianza = 50
                _DNI.NacionEmisora = _DNI.Nacion
                Exit Sub
            End If
        End If

        ' When only one of the two codes is set, it is copied to the other with confidence 50 and
        ' the matching nation name; when neither is set, nothing happens.
        If Not String.IsNullOrEmpty(_DNI.CodigoPaisEmisor) AndAlso String.IsNullOrEmpty(_DNI.CodigoPais) Then
            _DNI.CodigoPais = _DNI.CodigoPaisEmisor
            _DNI.CodigoPaisConfianza = 50
            _DNI.Nacion = _DNI.NacionEmisora
        ElseIf String.IsNullOrEmpty(_DNI.CodigoPaisEmisor) AndAlso Not String.IsNullOrEmpty(_DNI.CodigoPais) Then
            _DNI.CodigoPaisEmisor = _DNI.CodigoPais
            _DNI.CodigoPaisEmisorConfianza = 50
            _DNI.NacionEmisora = _DNI.Nacion
        End If

    End Sub

End Class
