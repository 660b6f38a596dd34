' Turns an identity document into a travellers' register entry, kept as a pipe-delimited text file
' per hotel and day, and keeps the hotel settings as XML under the user's application data folder.
' CrearVisita reads the settings, validates the document and maps it onto a RegT2. It then hands
' the record to CrearEntrada, which gets or creates today's file through ObtenerArchivo, rewrites
' the header count and only then appends the record. The settings object is cached in a field and
' shared: ObtenerArchivo advances its counter and persists it through GuardarConfig whenever it
' creates a new file.
Imports System.Text
Imports System.Xml.Serialization
Imports System.IO
Imports Lorvivex.DigiIdentidad.Core

Public Class ControlHoteles

    Private Const nombre_fichero_muestra As String = "DOCUMENTO_EJEMPLO_NO_USAR.rtf"
    Private Const nombre_fichero_platilla As String = "PLANTILLA_PARTE_VIAJEROS.rtf"

#Region "Properties"
    Public Property PathDelFicheroDeConfiguracion As String
    Friend Property DirectorioConfiguracion As String
    Public Property RutaDocumentoDeMuestra As String
    Public Property RutaPlantillaDocumento As String
    Private Property config As ConfiguracionHotel
#End Region

    ''' <summary>
    ''' Every path is derived from the configuration file's location, so the sample document and
    ''' template sit in the same folder; setting PathDelFicheroDeConfiguracion later does not
    ''' recompute the other three.
    ''' </summary>
    Sub New()
        'Inicializando las rutas...
        PathDelFicheroDeConfiguracion = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Lorvivex\DigiIdentidad\GestionHotelera.xml"
        DirectorioConfiguracion = Path.GetDirectoryName(PathDelFicheroDeConfiguracion)
        RutaDocumentoDeMuestra = Path.Combine(DirectorioConfiguracion, nombre_fichero_muestra)
        RutaPlantillaDocumento = Path.Combine(DirectorioConfiguracion, nombre_fichero_platilla)

        config = Nothing
    End Sub

    ''' <summary>
    ''' Writes only when the settings are enabled or a settings file already exists, so a disabled
    ''' configuration is never created from nothing but an existing one can be switched off; the
    ''' cache is replaced only when the write happens.
    ''' </summary>
    Public Sub GuardarConfig(configHotel As ConfiguracionHotel)
        If configHotel.Activado OrElse File.Exists(PathDelFicheroDeConfiguracion) Then
            XMLSerialize(PathDelFicheroDeConfiguracion, configHotel)
            config = configHotel
        End If
    End Sub

    ''' <summary>
    ''' After the first successful read the cached object is returned, so edits to the XML on disk
    ''' are not seen until GuardarConfig replaces the cache; with no cache and no file it returns
    ''' Nothing, and a file that fails to deserialize raises an exception carrying the path and the
    ''' original error.
    ''' </summary>
    Public Function LeerConfiguracion() As ConfiguracionHotel
        If Not IsNothing(config) Then
            Return config
        ElseIf File.Exists(PathDelFicheroDeConfiguracion) Then
            Try
                Dim result = XMLDeSerialize(Of ConfiguracionHotel)(PathDelFicheroDeConfiguracion)
                config = result
                Return result
            Catch ex As Exception
                Throw New Exception("Error al leer el fichero de config: " & PathDelFicheroDeConfiguracion, ex)
            End Try
        Else
            Return Nothing
        End If
    End Function

    Public Function CrearVisita(documento As ntnDocumentoIdentidad) As Boolean
        Return CrearVisita(documento, Date.Today)
    End Function

    ''' <summary>
    ''' FechaEntrada is written into the record, but the file the record lands in is chosen by the
    ''' current clock in ObtenerArchivo; exceptions from file access propagate to the caller.
    ''' </summary>
    Public Function CrearVisita(documento As ntnDocumentoIdentidad, FechaEntrada As Date) As Boolean
        Dim configuracion = LeerConfiguracion()

        'Si no está definida la configuración, no facturamos, es decir retornamos True para deja pasar
        If IsNothing(configuracion) OrElse Not configuracion.Activado Then Return True

        'Si las props del objeto de visita no son válidas (eg. Null Reference) retornar False
        If Not ValidarDatos(documento) Then Return False

        Dim RegistroHotel As New RegT2
        RegistroHotel.EstableceFechaDeNacimiento(documento.FechaNacimiento)
        RegistroHotel.EstableceFechaEntrada(FechaEntrada)

        ' Residence cards, residence permits and special passports can pass validation without an
        ' issue date; an empty string is still passed on, only Nothing skips the call.
        If Not IsNothing(documento.FechaExpedicion) Then
            RegistroHotel.EstableceFechaExpedicionDocIdentidad(documento.FechaExpedicion)
        End If
        RegistroHotel.Nombre = documento.NombrePropio
        RegistroHotel.PrimerApellido = documento.NombreApellidoPrimero
        RegistroHotel.SegundoApellido = documento.NombreApellidoSegundo

        ' Any other value, including an unset one, is written as M.
        If documento.Sexo = ntnSexo.Mujer Then
            RegistroHotel.Sexo = "F"
        Else
            RegistroHotel.Sexo = "M"
        End If

        RegistroHotel.PaisNacionalidad = documento.Nacion

        RegistroHotel.EstableceTipoDeDocumentoIdentidad(documento.TipoDeDocumento)
        ' The code read back after EstableceTipoDeDocumentoIdentidad picks the field: D or C go to
        ' the identity-document number, every other code to the passport number, and the unused
        ' field is not assigned.
        If RegistroHotel.TipoDeDocumentoIdentidad = "D" Or RegistroHotel.TipoDeDocumentoIdentidad = "C" Then
            RegistroHotel.NumeroDocIdentidad = documento.NumeroDocumento
        Else
            RegistroHotel.NumeroDePasaporte = documento.NumeroDocumento
        End If

        CrearEntrada(RegistroHotel, documento, configuracion, FechaEntrada)

        Return True
    End Function

    ''' <summary>
    ''' Each check returns False on the first failure, so the order only decides which rule rejects
    ''' a document, not the outcome.
    ''' </summary>
    Public Function ValidarDatos(ntnDocumentoIdentidad As ntnDocumentoIdentidad) As Boolean
        If (String.IsNullOrEmpty(ntnDocumentoIdentidad.NumeroDocumento)) Then Return False
        If (String.IsNullOrEmpty(ntnDocumentoIdentidad.NombrePropio)) Then Return False
        If (String.IsNullOrEmpty(ntnDocumentoIdentidad.NombreApellidoPrimero)) Then Return False
        If (String.IsNullOrEmpty(ntnDocumentoIdentidad.FechaNacimiento)) Then Return False
        'La nacionalidad es obligatoria salvo en la cedula de identidad especial
        If (String.IsNullOrEmpty(ntnDocumentoIdentidad.Nacion) AndAlso Not ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.CedulaIdentidadEspecial) Then Return False
        'Nunca puede ser datos reconocidos.
        If (ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.DireccionCategoriaAspirante Or _
            ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.ProvinciaCodigoProvincia Or _
            ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.ProvinciaNombre Or _
            ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.datosReconocidoCargo Or _
            ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.FechaCad_DatosReconocidoTieneFoto Or _
            ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.Desconocido Or _
            ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.datosReconocidoNombreOrganismo) Then Return False

        Dim dateComprobacion As Date
        ' Date.TryParse uses the current culture; the parsed value is discarded.
        If Not (Date.TryParse(ntnDocumentoIdentidad.FechaNacimiento, dateComprobacion)) Then Return False
        ' The issue date must parse for every type except residence card, special passport and
        ' residence permit, which may have it missing or malformed.
        If (Not (ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.TarjetaResidencia) AndAlso _
        Not (ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.PasaporteEspecial) AndAlso Not (ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.PermisoResidencia) AndAlso
                Not (Date.TryParse(ntnDocumentoIdentidad.FechaExpedicion, dateComprobacion))) Then Return False
        ' The second surname is required unless the type is one of the seven passport or residence
        ' kinds listed, so a CedulaIdentidad without one is rejected.
        If (Not (ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.PasaporteEspecial) And
            Not (ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.TarjetaResidencia) And
            Not (ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.PermisoResidencia) And
                Not (ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.Pasaporte) And
                Not (ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.PasaporteEuropeo) And
                Not (ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.PasaporteEspecialDiplomatico) And
                Not (ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.PasaporteEspecialOficial) AndAlso
                String.IsNullOrEmpty(ntnDocumentoIdentidad.NombreApellidoSegundo)) Then Return False

        'The date of issue is mandatory for "Cedula de identidad" and "Cedula Extranjero"
        If ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.CedulaIdentidad Or ntnDocumentoIdentidad.TipoDeDocumento = ntnTipoDocumento.CedulaExtranjero Then
            If String.IsNullOrEmpty(ntnDocumentoIdentidad.FechaExpedicion) Then Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Reuses an entry in the current year folder created today whose name starts with the hotel
    ''' code and a dot; only when none exists does it create a new file with its header and advance
    ''' and save the counter, so even callers that only want a path can create a file.
    ''' </summary>
    Public Function ObtenerArchivo(Configuracion As ConfiguracionHotel) As String

        Dim TimeStamp = Date.Now
        Dim Contador = Configuracion.Contador.ToString()
        Dim RutaCarpetaDeAno As String = Path.Combine(Configuracion.RutaArchivos, TimeStamp.Year.ToString())

        If Directory.Exists(RutaCarpetaDeAno) Then
            Dim di As New IO.DirectoryInfo(RutaCarpetaDeAno)
            ' Creation time, not the name, ties a file to a day; the first match found is used.
            Dim fileOrDirectory = di.GetFileSystemInfos.Where(Function(f) f.CreationTime.Date = Now.Date And f.Name.StartsWith(Configuracion.CodigoHotel & ".")).FirstOrDefault()

            If Not IsNothing(fileOrDirectory) Then
                Return fileOrDirectory.FullName
            End If
        End If

        ' Pads the counter to three digits: 7 becomes "007", 42 becomes "042", and longer values
        ' are left as they are.
        If Contador.Length = 1 Then
            Contador = "00" & Contador
        End If
        If Contador.Length = 2 Then
            Contador = "0" & Contador
        End If

        Dim RutaDelArchivo As String = Path.Combine(Configuracion.RutaArchivos, TimeStamp.Year.ToString(), Configuracion.CodigoHotel & "." + Contador)

        Dim RutaFicheroCarpeta = Path.GetDirectoryName(RutaDelArchivo)
        If Directory.Exists(RutaFicheroCarpeta) = False Then
            Directory.CreateDirectory(RutaFicheroCarpeta)
        End If

        CrearArchivo(RutaDelArchivo, Configuracion, 1)

        Configuracion.Contador += 1
        ' The counter runs from 1 to 999 and wraps to 1; GuardarConfig persists it only when the
        ' settings are enabled or the file exists.
        If Configuracion.Contador = 1000 Then Configuracion.Contador = 1
        GuardarConfig(Configuracion)

        Return RutaDelArchivo

    End Function

    ''' <summary>
    ''' Overwrites the sample document with the embedded resource text on every call.
    ''' </summary>
    Public Function ExtraerDocumentoPrueba() As String
        Dim documentoPrueba As String = My.Resources.DOCUMENTO_EJEMPLO_NO_USAR

        If File.Exists(RutaDocumentoDeMuestra) Then
            File.Delete(RutaDocumentoDeMuestra)
        End If

        Using fs = New FileStream(RutaDocumentoDeMuestra, FileMode.Create)
            Using writer = New StreamWriter(fs)
                writer.Write(documentoPrueba)
            End Using
        End Using

        Return RutaDocumentoDeMuestra
    End Function

    ''' <summary>
    ''' Creates an empty template file if missing but never fills it; an existing file is left
    ''' untouched.
    ''' </summary>
    Public Function ObtenerRutaPlantilla() As String
        If Not File.Exists(RutaPlantillaDocumento) Then
            Using fs = New FileStream(RutaPlantillaDocumento, FileMode.Create)

            End Using
        End If

        Return RutaPlantillaDocumento
    End Function

#Region "Xml deserializer"
    ''' <summary>
    ''' Serializes an object to XML
    ''' </summary>
    ''' <typeparam name="T">The type that you want to serialize</typeparam>
    ''' <param name="fileName">The file you want to save this to</param>
    ''' <param name="obj">The object to serialize</param>
    Public Sub XMLSerialize(Of T)(fileName As String, obj As T)
        Dim xml As New XmlSerializer(GetType(T))
        ' StreamWriter overwrites an existing file and does not create folders, so the
        ' configuration directory must exist before the first save.
        Using Writer As StreamWriter = New StreamWriter(fileName)
            xml.Serialize(Writer, obj)
        End Using
    End Sub

    ''' <summary>
    ''' Deserializes an object from a file
    ''' </summary>
    ''' <typeparam name="T">The type to deserialize</typeparam>
    ''' <param name="fileName">The file you want to deserialize</param>
    ''' <returns>The deserialized object</returns>
    Public Function XMLDeSerialize(Of T)(fileName As String) As T
        Dim xml As New XmlSerializer(GetType(T))
        Using reader As StreamReader = New StreamReader(fileName)
            Return CType(xml.Deserialize(reader), T)
        End Using
    End Function
#End Region

    ''' <summary>
    ''' The header is rewritten from the line count before the record is appended, so the count
    ''' equals the records after the append: a new file has only the header, giving 1, then record
    ''' one is added; next time header plus one record give 2, then record two is added.
    ''' </summary>
    Private Sub CrearEntrada(nuevoRegistro As RegT2, documento As ntnDocumentoIdentidad, Configuracion As ConfiguracionHotel, FechaEntrada As Date)
        Dim nombreArchivo As String
        nombreArchivo = ObtenerArchivo(Configuracion)
        modificarcabecera(nombreArchivo, Configuracion)
        InsertaRegistroVisita(nuevoRegistro, nombreArchivo)
    End Sub

    Private Sub CrearArchivo(nombreArchivo As String, Configuracion As ConfiguracionHotel, elementos As Integer)
        ' File.Create truncates an existing file; the header is written without a line break, in
        ' the code page 28591 encoding used by every read and write of the register.
        Dim nuevoArchivo As Stream = File.Create(nombreArchivo)
        Dim escribir As StreamWriter = New StreamWriter(nuevoArchivo, System.Text.Encoding.GetEncoding(28591))
        Dim reg = New RegT1

        reg.CodigoDeEstablecimiento = Configuracion.CodigoHotel
        Dim TimeStamp = Date.Now

        ' Month, day, hour and minute are zero-padded to two digits, giving yyyyMMdd and HHmm;
        ' month 3 becomes "03" and 9:07 becomes "0907".
        Dim mes = TimeStamp.Month.ToString
        If mes.Length = 1 Then mes = "0" & mes

        Dim day = TimeStamp.Day.ToString
        If day.Length = 1 Then day = "0" & day

        reg.FechaConfeccionFichero = TimeStamp.Year.ToString + mes + day

        Dim hora = TimeStamp.Hour.ToString
        If hora.Length = 1 Then hora = "0" & hora

        Dim minutos = TimeStamp.Minute.ToString
        If minutos.Length = 1 Then minutos = "0" & minutos

        reg.HoraConfeccionFichero = hora + minutos
        reg.NombreDelEstablecimiento = Configuracion.NombreHotel
        escribir.Write(CreateRegister(elementos, reg))
        escribir.Flush()
        escribir.Close()
    End Sub

    Private Function CreateRegister(elements As Integer, reg As RegT1) As String
        ' Fields are pipe-separated, led by the record type 1 and closed by a trailing pipe.
        Return "1|" & reg.CodigoDeEstablecimiento & "|" & reg.NombreDelEstablecimiento & "|" & reg.FechaConfeccionFichero & "|" & reg.HoraConfeccionFichero & "|" & elements.ToString() & "|"
    End Function

    Private Sub InsertaRegistroVisita(Registro As RegT2, nombreArchivo As String)
        ' Appends the type-2 record without a line break; the next modificarcabecera call
        ' terminates it, since File.WriteAllLines ends every line.
        Dim escribir As StreamWriter = New StreamWriter(nombreArchivo, True, System.Text.Encoding.GetEncoding(28591))
        Dim nuevoRegistro As String
        nuevoRegistro = "2|" & Registro.NumeroDocIdentidad & "|" & Registro.NumeroDePasaporte & "|" & Registro.TipoDeDocumentoIdentidad _
                            & "|" & Registro.FechaExpedicionDocIdentidad & "|" & Registro.PrimerApellido & "|" & Registro.SegundoApellido _
                            & "|" & Registro.Nombre & "|" & Registro.Sexo & "|" & Registro.FechaDeNacimiento & "|" & Registro.PaisNacionalidad _
                            & "|" & Registro.FechaEntrada & "|"

        escribir.Write(nuevoRegistro)
        escribir.Flush()
        escribir.Close()
    End Sub

    ''' <summary>
    ''' Replaces the first line with a header stamped with the current time and current hotel name
    ''' and code, keeps every other line, and counts all lines, header included; it expects the
    ''' header line CrearArchivo writes.
    ''' </summary>
    Private Sub modificarcabecera(nombreArchivo As String, Configuracion As ConfiguracionHotel)

        Dim CabeceraModificada As New RegT1
        Dim ficheroCompleto() As String = File.ReadAllLines(nombreArchivo, System.Text.Encoding.GetEncoding(28591))
        Dim cabeceraNueva, cabeceraLinea As String
        Dim Cuenta As Integer

        cabeceraLinea = ficheroCompleto(0)

        Dim TimeStamp = Date.Now

        Dim mes = TimeStamp.Month.ToString
        If mes.Length = 1 Then mes = "0" & mes

        Dim day = TimeStamp.Day.ToString
        If day.Length = 1 Then day = "0" & day

        CabeceraModificada.FechaConfeccionFichero = TimeStamp.Year.ToString + mes + day

        Dim hora = TimeStamp.Hour.ToString
        If hora.Length = 1 Then hora = "0" & hora

        Dim minutos = TimeStamp.Minute.ToString
        If minutos.Length = 1 Then minutos = "0" & minutos

        CabeceraModificada.HoraConfeccionFichero = hora + minutos
        CabeceraModificada.NombreDelEstablecimiento = Configuracion.NombreHotel
        CabeceraModificada.CodigoDeEstablecimiento = Configuracion.CodigoHotel

        Cuenta = ficheroCompleto.Count()
        cabeceraNueva = CreateRegister(Cuenta, CabeceraModificada)
        ficheroCompleto(0) = cabeceraNueva
        File.WriteAllLines(nombreArchivo, ficheroCompleto, System.Text.Encoding.GetEncoding(28591))

    End Sub

End Class
