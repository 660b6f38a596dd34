Public Class ProcesarMRZ

    Private _DocId As ntnDocumentoIdentidad

    ''' <summary>
    ''' Es la cadena con todos los datos del documento de Identidad.
    ''' Debe de existir ya que se ha rellenado con las funciones anteriores
    ''' </summary>

    Public Property DocId() As ntnDocumentoIdentidad

        Get
            Return _DocId

        End Get

        Set(ByVal value As ntnDocumentoIdentidad)
            _DocId = value
        End Set

    End Property


    Private _PrimeraLineaMRZ As String

    ''' <summary>
    ''' Almacena los datos de la primera linea de la M.R.Z.
    ''' </summary>

    Public Property PrimeraLineaMRZ() As String

        Get
            Return _PrimeraLineaMRZ
        End Get

        Set(ByVal value As String)
            _PrimeraLineaMRZ = value
        End Set

    End Property


    Private _SegundaLineaMRZ As String

    ''' <summary>
    '''  Almacena los datos de la segunda linea de la M.R.Z.
    ''' </summary>

    Public Property SegundaLineaMRZ() As String

        Get
            Return _SegundaLineaMRZ
        End Get

        Set(ByVal value As String)
            _SegundaLineaMRZ = value
        End Set

    End Property


    Private _TereceraLineaMRZ As String

    ''' <summary>
    '''  Almacena los datos de la tercera linea de la M.R.Z.
    '''  Puede estar vacio si el documento solo tiene 2 lineas M.R.Z.
    ''' </summary>

    Public Property TereceraLineaMRZ() As String

        Get
            Return _TereceraLineaMRZ
        End Get

        Set(ByVal value As String)
            _TereceraLineaMRZ = value
        End Set

    End Property

    Private _OCRLeidoMRZ As String

    ''' <summary>
    '''  Almacena las lineas leidas de O.C.R.
    '''  Ponemos los renglones concatenados co retorno de carro
    ''' </summary>

    Public Property OCRLeidoMRZ() As String

        Get
            Return _OCRLeidoMRZ
        End Get
        Set(ByVal value As String)
            _OCRLeidoMRZ = value
        End Set

    End Property

    Private _MRZCorregido As String

    ''' <summary>
    '''  Almacena las lineas corregidas a partir de datos ya obtenidos de la zonas V.I.Z.
    ''' </summary>

    Public Property MRZCorregido() As String

        Get
            Return _MRZCorregido
        End Get
        Set(ByVal value As String)
            _MRZCorregido = value
        End Set
    End Property

    Private _MRZDosLineas As Boolean = False

    ''' <summary>
    ''' Bandera que indica si se procesan dos o tres lineales de M.R.Z.
    ''' </summary>

    Public Property MRZDosLineas() As Boolean

        Get
            Return _MRZDosLineas

        End Get
        Set(ByVal value As Boolean)
            _MRZDosLineas = value
        End Set
    End Property

    Sub ReconstruirMRZs()

        ' The OCR text must be rebuilt first, because the fallback branch of ReconstruirCorregido
        ' copies _OCRLeidoMRZ. An exception in either step is swallowed and ends both, so the
        ' properties keep whatever they held at that moment.
        Try
            ReconstruirOCR()
            ReconstruirCorregido()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Almacena en una propiedad el MRZ leido por el OCR 
    ''' </summary>

    Private Sub ReconstruirOCR()

        ' DocId must be set before this runs. Otherwise the assignment to MRZLeidoOCR throws, and
        ' the corrected rebuild is skipped as well.
        Dim ProcMRZ_OCR As New ProcesarMRZRecostruir

        With ProcMRZ_OCR
            .Linea1 = _PrimeraLineaMRZ
            .Linea2 = _SegundaLineaMRZ
            .Linea3 = _TereceraLineaMRZ

            .ReconstruirMRZ()
            _OCRLeidoMRZ = .MRZReco
            _DocId.MRZLeidoOCR = _OCRLeidoMRZ

        End With

    End Sub

    ''' <summary>
    ''' Almacena en una propiedad el MRZ leido y corregido a patir de los datos de las zona V.I.Z.
    ''' </summary>

    Private Sub ReconstruirCorregido()

        ' Each call uses a fresh rebuilder, so its Linea1 to Linea3 start as Nothing. Only the
        ' lines a branch builds or loads end up in MRZReco.
        Dim ProcMRZ_Corregido As New ProcesarMRZRecostruir
        ' Set by the branches that give DocId.MRZ its final value themselves.
        Dim MRZAsignado As Boolean = False

        ' Cargamos los datos comunes
        With ProcMRZ_Corregido
            ' Every Re* method reads DocID, so it is loaded before any branch runs.
            .DocID = _DocId

            Select Case _DocId.TipoDeDocumento

                ' DNI Nacional
                ' En estos documentos obtenemos el MRZ a partir de los datos VIZ
                ' No necesitamos recuperar la informacion del M.R.Z. leido por OCR
                Case Core.ntnTipoDocumento.DNI
                    .ReconstruirDNI()

                ' eDNI
                Case Core.ntnTipoDocumento.eDNI, Core.ntnTipoDocumento.eDNI30
                    .ReconstruireDNI30()
                    _DocId.MRZ = .MRZReco

                Case Core.ntnTipoDocumento.DNIAntiguo

                    _DocId.MRZ = "Sin M.R.Z."
                    MRZAsignado = True

                ' Extranjeros
                Case Core.ntnTipoDocumento.Extranjero
                    ' The foreign three-line layout copies the tail of this OCR line past the
                    ' fields it builds itself, so the line must be loaded before rebuilding.
                    .Linea1 = _PrimeraLineaMRZ
                    .ReconstruirExtranjero()

                    ' Pasaporte
                Case Core.ntnTipoDocumento.Pasaporte

                    ' Permiso de Residenia
                Case Core.ntnTipoDocumento.PermisoResidencia

                    '  NIE Español
                Case Core.ntnTipoDocumento.NIE

                    ' NIE Antiguo
                Case Core.ntnTipoDocumento.NIEAntiguo

                    ' Permiso de Conducir Español
                Case Core.ntnTipoDocumento.PermisoConducir

                    ' En los otros documentos nos quedamos con el M.R.Z. leido
                Case Else

                     _DocId.MRZ = _OCRLeidoMRZ
                     MRZAsignado = True

            End Select

            ' This runs after every branch, so MRZCorregido always ends as the rebuilt text.
            ' DocId.MRZ takes it too, except after the two branches above that assign their own.
            _MRZCorregido = .MRZReco
            If Not MRZAsignado Then
                _DocId.MRZ = .MRZReco
            End If

        End With
        



    End Sub

End Class

Public Class ProcesarMRZRecostruir

    Private _DocID As ntnDocumentoIdentidad

    ''' <summary>
    ''' Datos del documento de identidad
    ''' Necesitamos conocerlos para poder hacer las comparacione
    ''' </summary>

    Public Property DocID() As ntnDocumentoIdentidad

        Get
            Return _DocID

        End Get
        Set(ByVal value As ntnDocumentoIdentidad)
            _DocID = value
        End Set

    End Property

    ''' <summary>
    ''' Linea1 to Linea3 are both input and output. The Re* methods overwrite them, and
    ''' ReconstruirMRZ joins whatever they hold.
    ''' </summary>
    Public Linea1 As String

    Public Linea2 As String

    Public Linea3 As String


    Private _MRZReco As String

    ''' <summary>
    ''' Contiene el M.R.Z. reconstruido.
    ''' </summary>

    Public Property MRZReco() As String

        Get
            Return _MRZReco
        End Get

        Set(ByVal value As String)
            _MRZReco = value
        End Set

    End Property

    ''' <summary>
    ''' Genera el MRZ de un eDNI30 desde los datos VIZ
    ''' </summary>
    ''' <remarks></remarks>
    Sub ReconstruireDNI30()

        ' The lines are built first and joined last. An exception in any step is swallowed, and
        ' MRZReco keeps its previous value, which is Nothing on a fresh instance.
        Try

            RePrimeraLinea_eDNI()
            ReSegundaLinea_DNI()
            ReTerceraLinea_DNI()
            ReconstruirMRZ()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Genera el MRZ de un DNI Nacional desde los datos VIZ.
    ''' </summary>
    ''' <remarks></remarks>
    Sub ReconstruirDNI()

        Try

            RePrimeraLinea_DNI()
            ReSegundaLinea_DNI()
            ReTerceraLinea_DNI()
            ReconstruirMRZ()

        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Genera el MRZ de un DNI Extranjero desde los datos VIZ.
    ''' </summary>
    ''' <remarks></remarks>
    Sub ReconstruirExtranjero()

        Try

            ' The layout choice comes from glProcesarMRZ, not from this instance, and so does the
            ' document-number tail in the two-line case. The two-line path leaves Linea3
            ' untouched, so on a fresh instance only two lines are joined.
            If glProcesarMRZ.MRZDosLineas Then

                ' DNI Dos lineas 
                RePrimeraExtranjeroDosLineas()
                ReSegundaExtranjerosDosLineas()

            Else

                RePrimeraExtranjeroTresLineas()
                ReSegundaLinea_DNI()
                ReTerceraLinea_DNI()

            End If

            ReconstruirMRZ()

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' "IDESP" fills positions 1-5. RellenarSignoMenor pads to 30 but never cuts, so longer fields
    ''' give a longer line.
    ''' </summary>
    Private Sub RePrimeraLinea_eDNI()

        Dim sCadena As String = "IDESP"

        '  https://www.dnielectronico.es/video/PlasticoDnie.html

        ' Posiciones 6 - 14
        sCadena &= _DocID.NumeroSoporte

        ' Posicion  15 digito control del soporte
        sCadena &= _DocID.DigitoControl1NumDocOCRB

        ' el numero del documento ocupan las posiciones 16-30
        sCadena &= _DocID.NumeroDocumento

        Linea1 = RellenarSignoMenor(sCadena, 30)

    End Sub
    Private Sub RePrimeraLinea_DNI()

        Dim sCadena As String = "IDESP"

        ' Posiciones 6 - 14
        sCadena &= _DocID.NumeroDocumento

        ' Posicion 15 digito control del documento
        sCadena &= _DocID.DigitoControl1NumDocOCRB

        Linea1 = RellenarSignoMenor(sCadena, 30)

    End Sub

    ''' <summary>
    ''' Example: birth 31/07/1999, female, expiry 01/02/2030 and an empty country code give "990731"
    ''' + check + "F" + "300201" + check, which is 15 characters. Then 14 '&lt;' reach 29, and the
    ''' final check digit makes 30. A date that is not 8 digits after removing slashes is copied as
    ''' it is and shifts every later field.
    ''' </summary>
    Private Sub ReSegundaLinea_DNI()

        Dim sCadena As String = String.Empty

        ' posiciones 1 a 6, fecha de nacimiento

        sCadena &= FormatearFecha(_DocID.FechaNacimiento)

        ' posicion 7, digito de control del dnacimiento
        sCadena &= _DocID.digitoControl2FecNacOCRB

        ' posicion 8, sexo
        If _DocID.Sexo = ntnSexo.Femenino Then
            ' Any value other than Femenino writes M.
            sCadena &= "F"
        Else
            sCadena &= "M"
        End If

        ' posicion +1, 6 Fecha de caducidad
        sCadena &= FormatearFecha(_DocID.FechaCaducidad)

        ' posicion +1, digito de control del documento
        sCadena &= _DocID.digitoControl3FecCadOCRB

        ' posiciones +3, 15 - 7
        ' esto no se ha implementado, siempre resulta en blanco
        sCadena &= _DocID.CodigoPais

        ' los caracteres blanco, son signo menor
        sCadena = RellenarSignoMenor(sCadena, 29)

        ' posicion 1, digito de control
        sCadena &= _DocID.digitoControl4DigConOCRB

        ' Padding to 29 leaves exactly one place for the final check digit, provided the fields
        ' before it fit in 29.
        Linea2 = sCadena

    End Sub


    ''' <summary>
    ''' Example: GARCIA, LOPEZ and ANA MARIA give "GARCIA&lt;LOPEZ&lt;&lt;ANA&lt;MARIA", 23
    ''' characters, which is then padded to 30. Without a given name the line is only the surnames
    ''' plus "&lt;&lt;" and is not padded.
    ''' </summary>
    Private Sub ReTerceraLinea_DNI()

        Dim sCadena As String = String.Empty

        ' Apellido1,  posiciones 1+
        If Not String.IsNullOrEmpty(_DocID.NombreApellidoPrimero) Then
            sCadena &= _DocID.NombreApellidoPrimero.Replace(" ", "<")
        End If

        'Apellido2, posiciones +1
        If Not String.IsNullOrEmpty(_DocID.NombreApellidoSegundo) Then
            sCadena &= "<" & _DocID.NombreApellidoSegundo.Replace(" ", "<")
        End If

        ' el caracter <<  separa el primer apellido del segundo nombre
        '  posiciones no contadas
        sCadena &= "<<"

        '   nombre, posicion no contadas
        If Not String.IsNullOrEmpty(_DocID.NombrePropio) Then

            Linea3 = sCadena & _DocID.NombrePropio

            ' Linea3 is used as scratch here; its final value is set at the end.
            If Linea3.Length > 30 Then
                sCadena = Linea3.Substring(0, 30)
            ElseIf Linea3.Length < 30 Then
                sCadena = RellenarSignoMenor(Linea3, 30)
            Else
                sCadena &= _DocID.NombrePropio
            End If

            ' Replacing spaces after padding or cutting keeps the length at 30.
            sCadena = sCadena.Replace(" ", "<")

        End If

        Linea3 = sCadena


    End Sub

    ''' <summary>
    ''' Reconstruye la primera linea del M.R.Z. con los datos de un documento Extranjero sin numero identidad.
    ''' </summary>
    Private Sub RePrimeraExtranjeroDosLineas()

        ' The line is "ID", the issuer code and the surname cut or padded to 20. The last 6
        ' characters of the OCR first line are added when that line is longer than 20, so the
        ' result is 20 or 26 characters. NombreApellidoPrimero must not be Nothing, because
        ' Replace on it throws and the caller's Try drops the whole rebuild.
        Dim sCadena As String = "ID"

        '  ID(2)

        ' pais emisor(3)
        sCadena &= _DocID.CodigoPaisEmisor

        ' apellidos y nombre(13)
        ' El apellido  está almacenado en NombreApellidoPrimero

        Linea1 = sCadena & _DocID.NombreApellidoPrimero.Replace(" ", "<")

        If Linea1.Length > 20 Then
            sCadena = Linea1.Substring(0, 20)

        ElseIf Linea1.Length < 20 Then
            sCadena = RellenarSignoMenor(Linea1, 20)

        Else
            sCadena &= _DocID.NombreApellidoPrimero.Replace(" ", "<")
        End If

        ' El numero de documento esta de 1 a 6 últimos caracteres de la linea 1 del O.C.R.

        If Not String.IsNullOrEmpty(glProcesarMRZ.PrimeraLineaMRZ) Then
            If glProcesarMRZ.PrimeraLineaMRZ.Length > 20 Then
                sCadena &= Strings.Right(glProcesarMRZ.PrimeraLineaMRZ, 6)
            End If
        End If

        sCadena = sCadena.Replace(" ", "<")
        Linea1 = sCadena

    End Sub

    ''' <summary>
    ''' Reconstruye la Segunda linea del M.R.Z. con los datos de un documento Extranjero sin numero identidad.
    ''' </summary>

    Private Sub ReSegundaExtranjerosDosLineas()

        ' Fields are appended without fixed-width padding, so the line length follows the lengths
        ' of the fields.
        Dim sCadena As String = String.Empty

        ' ID document number(9)

        ' Los franceses llevan doble oro en el segundo renglon
        ' Excepcionalmente reconstruimos elMRZ conesos documentos
        If DocID.CodigoPaisEmisor = "FRA" Then
            ReSegundaFrancesesDosLineas()
            Exit Sub

        End If

        sCadena &= _DocID.NumeroDocumento

        ' country code(3)
        ' En el OCR lo leemos siempre en blanco

        'check digit(1)
        'optional data of the issuing country or organization(14)

        sCadena &= _DocID.DigitoControl1NumDocOCRB

        ' date of birth(6)
        sCadena &= FormatearFecha(_DocID.FechaNacimiento)

        ' check digit(1)
        sCadena &= _DocID.digitoControl2FecNacOCRB

        '  Solo ponemos el sexo si el documento lo trae. En caso contrario lo dejamos en blanco
        If DocID.CodigoPaisEmisor <> "DEU" Then


            ' sex(1)
            If _DocID.Sexo = ntnSexo.Femenino Then
                sCadena &= "F"
            Else
                sCadena &= "M"
            End If

        End If

        '  expiration date(6)
        sCadena &= FormatearFecha(_DocID.FechaCaducidad)

        ' check digit(1)
        sCadena &= _DocID.digitoControl3FecCadOCRB

        ' number of the holder's identity document, usually personal number(11)
        '  Esto no se ha reconocido par ningun extranjero

        ' Optional data of the issuing country/organization(14)

        '  check digit(1)
        sCadena &= _DocID.digitoControl4DigConOCRB

        Linea2 = sCadena


    End Sub

    ''' <summary>
    '''  Reconstruye los datos M.R.Z. de un documento frances.
    ''' </summary>

    Private Sub ReSegundaFrancesesDosLineas()

        ' Example: a 9-character number and its check digit leave 4 places for the given name.
        ' "ANA" becomes "ANA<", and "JEAN PAUL" becomes "JEAN<<PAUL", which is cut to "JEAN".
        ' NombrePropio must not be Nothing.
        Dim sCadena As String = String.Empty

        ' ID document number(9)
        sCadena &= _DocID.NumeroDocumento

        'check digit(1)
        sCadena &= _DocID.DigitoControl1NumDocOCRB

        Linea2 = sCadena & _DocID.NombrePropio.Replace(" ", "<<")

        If Linea2.Length > 14 Then
            sCadena = Linea2.Substring(0, 14)

        ElseIf Linea2.Length < 14 Then
            sCadena = RellenarSignoMenor(Linea2, 14)

        Else
            sCadena &= _DocID.NombrePropio.Replace(" ", "<<")
        End If

        ' date of birth(6)
        sCadena &= FormatearFecha(_DocID.FechaNacimiento)

        ' check digit(1)
        sCadena &= _DocID.digitoControl2FecNacOCRB

        ' sex(1)
        If _DocID.Sexo = ntnSexo.Femenino Then
            ' Here the sex follows the birth-date check digit.
            sCadena &= "F"
        Else
            sCadena &= "M"
        End If

        Linea2 = sCadena

    End Sub

    ''' <summary>
    ''' Rellena los caracteres en blanco con signo menor segun los renglones del M.R.Z.
    ''' </summary>
    ''' <remarks></remarks>

    Private Function RellenarSignoMenor(ByVal sCad As String, ByVal limitec As Integer) As String

        ' Pads on the right only and never truncates: "ABC" with a limit of 5 gives "ABC<<", and a
        ' 7-character string stays 7. sCad must not be Nothing.
        Dim ssalida As String = sCad

        If ssalida.Length < limitec Then

            For iCarac As Integer = 1 To limitec - ssalida.Length
                ssalida &= "<"
            Next

        End If


        Return ssalida

    End Function

    ''' <summary>
    ''' Une las lineas del M.R.Z. no vacias separadas por un salto de linea.
    ''' </summary>
    Sub ReconstruirMRZ()

        ' Empty or Nothing lines are skipped, so no blank line or trailing separator appears. If
        ' all lines are empty the result is an empty string. Lines are joined with LF only.
        Dim sCadena As String = String.Empty

        If Not String.IsNullOrEmpty(Linea1) Then
            sCadena = Linea1
        End If

        If Not String.IsNullOrEmpty(Linea2) Then
            If String.IsNullOrEmpty(sCadena) Then
                sCadena = Linea2
            Else
                sCadena &= vbLf & Linea2
            End If
        End If

        If Not String.IsNullOrEmpty(Linea3) Then
            If String.IsNullOrEmpty(sCadena) Then
                sCadena = Linea3
            Else
                sCadena &= vbLf & Linea3
            End If
        End If

        _MRZReco = sCadena

    End Sub
    ''' <summary>
    ''' Example: "31/07/1999" becomes "990731", and the century is dropped. Empty or Nothing gives
    ''' an empty string. Anything that is not 8 characters after removing slashes is returned
    ''' unchanged apart from the slashes.
    ''' </summary>
    Private Function FormatearFecha(ByVal sFecha As String) As String

        Dim sFechaFormateada As String = String.Empty

        If String.IsNullOrEmpty(sFecha) Then
            Return sFechaFormateada
        End If

        sFecha = sFecha.Replace("/", "")

        If sFecha.Length <> 8 Then
            Return sFecha
        End If

        'una vez quitadas las barras la fecha se compone
        'DIA.MES.AÑO (ddmmaaaa) de 8 digitos
        'pero solo interesan los dos ultimos digitos del año

        'ddmmyyyy  = 31071999
        'yymmdd    = 990731


        sFechaFormateada = Right(sFecha, 2) &
     sFecha.Substring(2, 2) &
        sFecha.Substring(0, 2)

        Return sFechaFormateada

    End Function

    Private Sub RePrimeraExtranjeroTresLineas()

        ' LetrasTipoDocumentoMRZ must not be Nothing. A one-letter type gets a "<" so that the
        ' type takes 2 places.
        Dim sCadena As String = _DocID.LetrasTipoDocumentoMRZ
        ' Aunque el documento sea DEU en el MRZ la leemos como D
        '  tipo de documento
        '

        If sCadena.Length = 1 Then sCadena &= "<"

        ' "D<<" keeps the 3-place issuer width for DEU.
        If _DocID.CodigoPaisEmisor = "DEU" Then
            sCadena &= "D<<"
        Else
            sCadena &= _DocID.CodigoPaisEmisor

        End If


        ' a continuacion ponemos lo que viene del OCR


        ' ID document number 1 - 9
        ' Debiera estar siempre, aunque sea en la PN.
        sCadena &= _DocID.NumeroDocumento

        ' 1 caracter, el digito de control
        sCadena &= _DocID.DigitoControl1NumDocOCRB

        ' Los caracteres que faltares, los sustituimos por el OCR
        ' Los paises no comunitarios  llega el 10 digito del pasaporte y varios signos <

        If Not String.IsNullOrEmpty(Linea1) AndAlso Linea1.Length > sCadena.Length Then
            ' Example: "I<" + "ESP" + a 9-character number + check digit is 15 characters, so an
            ' OCR line of 30 supplies positions 16-30 unchanged.
            sCadena &= Linea1.Substring(sCadena.Length, Linea1.Length - sCadena.Length)

        Else

            sCadena &= _DocID.NumeroDocumento
            sCadena &= _DocID.DigitoControl1NumDocOCRB

            sCadena = RellenarSignoMenor(sCadena, 30)

        End If

        ' After this the line is always exactly 30 characters.
        If sCadena.Length > 30 Then
            sCadena = sCadena.Substring(0, 30)
        ElseIf sCadena.Length < 30 Then
            sCadena = RellenarSignoMenor(sCadena, 30)
        End If

        Linea1 = sCadena


    End Sub

End Class
