' Exposes the application's settings as typed getters and setters over one SistemaDeConfiguracion
' instance, loaded from an XML file under the user's ApplicationData folder. The module's shared
' constructor creates that instance and loads the file on first use, and every later call reads or
' changes the same in-memory object. Most path getters follow one pattern: if the key exists in
' the "Rutas" section, its value is returned with %APPDATA%, %ALLUSERSPROFILE% and
' %CURRENTCONFIGFILEFOLDER% expanded. Otherwise a default is added, the whole configuration is
' written back to the file, and the default is returned. The Set methods and
' CambiarClavePersonalizada leave their new values only in memory until
' GuardarCambiosDeConfiguracion is called, and assigning PathDelFicheroDeConfiguracion reloads
' from another file.
Imports Lorvivex.DigiIdentidad.Core.Utilidades

Namespace Configuracion
    ''' <summary>
    ''' As a Module, every member is shared for the whole process and is called without an instance,
    ''' so all callers see and change the same loaded configuration.
    ''' </summary>
    Public Module Configuracion
        ''' <summary>
        ''' Backing field for the current configuration file. RemplazarVarEntorno reads it directly
        ''' to resolve %CURRENTCONFIGFILEFOLDER%, so that token always follows the most recently
        ''' assigned path.
        ''' </summary>
        Private _PathDelFicheroDeConfiguracion As String
        ''' <summary>
        ''' Read and written only through the Friend DirectorioConfiguracion property. Assigning
        ''' PathDelFicheroDeConfiguracion does not update it.
        ''' </summary>
        Private _DirectorioConfiguracion As String


        ''' <summary>
        ''' The single store behind every getter and setter in the module. It is created in the
        ''' constructor, and nothing in this module replaces it afterwards.
        ''' </summary>
        Private Property _SistemaDeConfiguracion As SistemaDeConfiguracion
        ''' <summary>
        ''' A Module's Sub New is a shared constructor. It runs once, before the first access to any
        ''' member of the module.
        ''' </summary>
        Sub New()
            'Inicializar configuración por defecto
            _DirectorioConfiguracion = IO.Path.GetDirectoryName(PathDelFicheroDeConfiguracion)

            ' The store must exist before the path is assigned below, because the
            ' PathDelFicheroDeConfiguracion setter calls CargarDesdeArchivo on this instance.
            _SistemaDeConfiguracion = New SistemaDeConfiguracion
            ' Any exception from resolving the folder or loading the file is discarded. The module
            ' therefore still initialises, and the getters that check for a key before reading can
            ' add their defaults later.
            Try
                PathDelFicheroDeConfiguracion = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Lorvivex\DigiIdentidad\Config.xml"
                _SistemaDeConfiguracion.CargarDesdeArchivo(PathDelFicheroDeConfiguracion)
            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' Obtiene o Establece la ruta del archivo de configuracion.
        ''' </summary>
        ''' <remarks>Al establecer el path se carga en memoria la nueva configuracion</remarks>
        Public Property PathDelFicheroDeConfiguracion() As String
            Get
                Return _PathDelFicheroDeConfiguracion
            End Get
            Set(ByVal value As String)
                ' Assigning a path immediately loads that file into the shared store. Nothing is
                ' saved to the previous file first, and DirectorioConfiguracion keeps its old
                ' value.
                _PathDelFicheroDeConfiguracion = value
                _SistemaDeConfiguracion.CargarDesdeArchivo(_PathDelFicheroDeConfiguracion)
            End Set
        End Property

        ''' <summary>
        ''' Plain accessor pair over _DirectorioConfiguracion with no validation. Friend, so it is
        ''' visible only inside this assembly.
        ''' </summary>
        Friend Property DirectorioConfiguracion() As String
            Get
                Return _DirectorioConfiguracion
            End Get
            Set(ByVal value As String)
                _DirectorioConfiguracion = value
            End Set
        End Property

        ''' <summary>
        ''' Writes the whole in-memory configuration to the current path. This is the only
        ''' persistence point in the module; the getters call it after adding a default, and callers
        ''' must call it after using the Set methods.
        ''' </summary>
        Public Sub GuardarCambiosDeConfiguracion()
            _SistemaDeConfiguracion.GuardarAArchivo(PathDelFicheroDeConfiguracion)
        End Sub

        ''' <summary>
        ''' Find-or-add pattern shared by the path getters. An existing logPath is returned
        ''' expanded. A missing one is created with a default, saved at once, and the same default
        ''' is returned expanded, so a first call writes the file even when the caller only meant to
        ''' read.
        ''' </summary>
        Public Function RutaDelArchivoDeLog() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "logPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "logPath").Valor)
            Else
                ' The default is stored with the literal %APPDATA% token rather than an expanded
                ' folder. The file therefore keeps the token, and each read resolves it for the
                ' current user through RemplazarVarEntorno.
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "logPath", "%APPDATA%\Lorvivex\DigiIdentidad\Log\digiIdentidad.log", "Ruta del archivo de log", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\Log\digiIdentidad.log")
            End If
        End Function


        ''' <summary>
        ''' Same pattern for the AcusesDeRecibo directory. The result has no trailing separator, and
        ''' unlike RutaCarpetaTemporal the directory is not created here.
        ''' </summary>
        Public Function DirectorioDatosAcusesDeRecibo() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "AcusesDeRecibo") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "AcusesDeRecibo").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "AcusesDeRecibo", "%APPDATA%\Lorvivex\DigiIdentidad\AcuseRecibo", "Directorio de datos de los acuses de recibo", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\AcuseRecibo")
            End If
        End Function

#Region "Secciones de configuracion"
        ''' <summary>
        ''' Same find-or-add pattern with key apellidosPath, defaulting to Apellidos.xml in the
        ''' user's ApplicationData\Lorvivex\DigiIdentidad folder. The file itself is neither checked
        ''' nor created.
        ''' </summary>
        Public Function RutaDelDiccionarioDeApellidos() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "apellidosPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "apellidosPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "apellidosPath", "%APPDATA%\Lorvivex\DigiIdentidad\Apellidos.xml", "Ruta del diccionario de apellidos", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\Apellidos.xml")
            End If
        End Function
        ''' <summary>
        ''' Same pattern with key provinciasPath and default Provincias.xml.
        ''' </summary>
        Public Function RutaDelDiccionarioDeProvincias() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "provinciasPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "provinciasPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "provinciasPath", "%APPDATA%\Lorvivex\DigiIdentidad\Provincias.xml", "Ruta del diccionario de provincias", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\Provincias.xml")
            End If
        End Function
        ''' <summary>
        ''' Same pattern with key ciudadesPaisesPath and default CiudadesPaises.xml.
        ''' </summary>
        Public Function RutaDelDiccionarioDeCiudadesPaises() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "ciudadesPaisesPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "ciudadesPaisesPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "ciudadesPaisesPath", "%APPDATA%\Lorvivex\DigiIdentidad\CiudadesPaises.xml", "Ruta del diccionario relacional de ciudades-paises", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\CiudadesPaises.xml")
            End If
        End Function
        ''' <summary>
        ''' Same pattern with key ciudadesProvinciasPath and default CiudadesProvincias.xml.
        ''' </summary>
        Public Function RutaDelDiccionarioDeCiudadesProvincias() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "ciudadesProvinciasPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "ciudadesProvinciasPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "ciudadesProvinciasPath", "%APPDATA%\Lorvivex\DigiIdentidad\CiudadesProvincias.xml", "Ruta del diccionario relacional de ciudades-provincias", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\CiudadesProvincias.xml")
            End If
        End Function

        ''' <summary>
        ''' Same pattern with key nombresPropiosPath and default Nombres.xml.
        ''' </summary>
        Public Function RutaDelDiccionarioDeNombresPropios() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "nombresPropiosPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "nombresPropiosPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "nombresPropiosPath", "%APPDATA%\Lorvivex\DigiIdentidad\Nombres.xml", "Ruta del diccionario de nombres", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\Nombres.xml")
            End If
        End Function


        ''' <summary>
        ''' Same pattern with key localidadesPath and default Localidades.xml.
        ''' </summary>
        Public Function RutaDelDiccionarioDeLocalidades() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "localidadesPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "localidadesPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "localidadesPath", "%APPDATA%\Lorvivex\DigiIdentidad\Localidades.xml", "Ruta del diccionario de localidades", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\Localidades.xml")
            End If
        End Function

        ''' <summary>
        ''' Same pattern with key nacionalidadesPath and default Nacionalidades.xml.
        ''' </summary>
        Public Function RutaDelDiccionarioDeNacionalidades() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "nacionalidadesPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "nacionalidadesPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "nacionalidadesPath", "%APPDATA%\Lorvivex\DigiIdentidad\Nacionalidades.xml", "Ruta del diccionario de nacionalidades", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\Nacionalidades.xml")
            End If
        End Function

        ''' <summary>
        ''' Same pattern with key paisesPath and default Paises.xml.
        ''' </summary>
        Public Function RutaDelDiccionarioDePaises() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "paisesPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "paisesPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "paisesPath", "%APPDATA%\Lorvivex\DigiIdentidad\Paises.xml", "Ruta del diccionario de paises", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\Paises.xml")
            End If
        End Function

        ''' <summary>
        ''' Same pattern with key paisesInformacionPath and default PaisesInformacion.xml.
        ''' </summary>
        Public Function RutaDelDiccionarioDePaisesInformacion() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "paisesInformacionPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "paisesInformacionPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "paisesInformacionPath", "%APPDATA%\Lorvivex\DigiIdentidad\PaisesInformacion.xml", "Ruta del diccionario de informacion de paises", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\PaisesInformacion.xml")
            End If
        End Function

        ''' <summary>
        ''' Same pattern with key trigramasPath and default Trigramas.xml.
        ''' </summary>
        Public Function RutaDelDiccionarioDeTrigramas() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "trigramasPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "trigramasPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "trigramasPath", "%APPDATA%\Lorvivex\DigiIdentidad\Trigramas.xml", "Ruta del diccionario de trigramas de paises", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\Trigramas.xml")
            End If
        End Function

        ''' <summary>
        ''' Same pattern with key grandesCiudadesPath and default GrandesCiudades.xml.
        ''' </summary>
        Public Function RutaDelDiccionarioDeGrandesCiudades() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "grandesCiudadesPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "grandesCiudadesPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "grandesCiudadesPath", "%APPDATA%\Lorvivex\DigiIdentidad\GrandesCiudades.xml", "Ruta del diccionario de grandes ciudades", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\GrandesCiudades.xml")
            End If
        End Function

        ''' <summary>
        ''' Same pattern with key ViasPath, written with a leading capital as shown, and default
        ''' Vias.xml.
        ''' </summary>
        Public Function RutaDelDiccionarioDeVias() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "ViasPath") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "ViasPath").Valor)
            Else
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "ViasPath", "%APPDATA%\Lorvivex\DigiIdentidad\Vias.xml", "Ruta del diccionario de vias", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno("%APPDATA%\Lorvivex\DigiIdentidad\Vias.xml")
            End If
        End Function
#End Region

#Region "Utilidades"
        ''' <summary>
        ''' Returns the expanded temporary folder, creating it on disk if needed, always ending in a
        ''' backslash.
        ''' </summary>
        Public Function RutaCarpetaTemporal() As String
            Dim Temporal As String
            ' There is no existence check or default here, so TemporalPath must already be present
            ' in the Rutas section of the loaded file.
            Temporal = RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "TemporalPath").Valor)
            ' FileIO.FileSystem.CreateDirectory also creates any missing parent folders, so a deep
            ' configured path works on first use.
            If Not FileIO.FileSystem.DirectoryExists(Temporal) Then
                FileIO.FileSystem.CreateDirectory(Temporal)
            End If
            ' Guarantees a trailing separator so callers can append a file name directly. For
            ' example, C:\Temp becomes C:\Temp\, while C:\Temp\ is left unchanged.
            If Not Temporal.EndsWith("\") Then
                Temporal = Temporal & "\"
            End If
            Return Temporal
        End Function

        ''' <summary>
        ''' Same find-or-add pattern, but the default is derived from the configured TemporalPath,
        ''' so that key must exist when this key is missing.
        ''' </summary>
        Public Function RutaArchivoEsperaReversoEscanerCamaPlanaManual() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "RutaArchivoEsperaReversoEscanerCamaPlanaManual") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "RutaArchivoEsperaReversoEscanerCamaPlanaManual").Valor)
            Else
                ' Takes the raw, unexpanded TemporalPath. The stored default then keeps any %...%
                ' tokens, and they are expanded only when the value is returned.
                Dim temporal = _SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "TemporalPath").Valor
                ' Path.Combine inserts a separator when needed. A TemporalPath of %APPDATA%\Tmp
                ' yields %APPDATA%\Tmp\EsperaReversoEscanerCamaPlanaManual.xml.
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "RutaArchivoEsperaReversoEscanerCamaPlanaManual", IO.Path.Combine(temporal, "EsperaReversoEscanerCamaPlanaManual.xml"), "Ruta del archivo que indica que se esta esperando para escanear el reverso del documento en un escaner de cama plana", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return RemplazarVarEntorno(IO.Path.Combine(temporal, "EsperaReversoEscanerCamaPlanaManual.xml"))
            End If
        End Function
        ''' <summary>
        ''' Ensures the key exists, saving its default if it had to be added, and then overwrites it
        ''' with Ruta.
        ''' </summary>
        Public Sub SetRutaArchivoEsperaReversoEscanerCamaPlanaManual(ByVal Ruta As String)
            If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "RutaArchivoEsperaReversoEscanerCamaPlanaManual") Then
                Dim temporal = _SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "TemporalPath").Valor
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "RutaArchivoEsperaReversoEscanerCamaPlanaManual", IO.Path.Combine(temporal, "EsperaReversoEscanerCamaPlanaManual.xml"), "Ruta del archivo que indica que se esta esperando para escanear el reverso del documento en un escaner de cama plana", String.Empty)
                GuardarCambiosDeConfiguracion()
            End If
            ' This assignment changes the store only in memory. It reaches the file only on the
            ' next GuardarCambiosDeConfiguracion, including the one the getters run after adding
            ' any default.
            _SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "RutaArchivoEsperaReversoEscanerCamaPlanaManual").Valor = Ruta
        End Sub

        ''' <summary>
        ''' Machine-wide folder under CommonApplicationData, ending in a backslash. It is built from
        ''' the system folder alone and is not read from the configuration.
        ''' </summary>
        Friend Function RutaCarpetaAplicacion() As String
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Lorvivex\DigiIdentidad\"
        End Function
        ''' <summary>
        ''' Find-or-add for the OCR folder, defaulting to the OCR subfolder of
        ''' RutaCarpetaAplicacion.
        ''' </summary>
        Friend Function RutaMotorOCRspa() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "RutaMotorOCRspa") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "RutaMotorOCRspa").Valor)
            Else
                Dim ruta As String = IO.Path.Combine(RutaCarpetaAplicacion(), "OCR")
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "RutaMotorOCRspa", ruta, "Ruta del diccionario castellano OCR", String.Empty)
                GuardarCambiosDeConfiguracion()
                ' The default is already an absolute path built from a system folder, so it is
                ' stored and returned without token expansion.
                Return ruta
            End If
        End Function
        ''' <summary>
        ''' Same as RutaMotorOCRspa, but for the Patrones subfolder of RutaCarpetaAplicacion.
        ''' </summary>
        Friend Function RutaPatrones() As String
            If _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Rutas", "RutaPatrones") Then
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Rutas", "RutaPatrones").Valor)
            Else
                Dim ruta As String = IO.Path.Combine(RutaCarpetaAplicacion(), "Patrones")
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Rutas", "RutaPatrones", ruta, "Ruta de la carpeta de los patrones de imagenes", String.Empty)
                GuardarCambiosDeConfiguracion()
                Return ruta
            End If
        End Function

        ''' <summary>
        ''' Expands only three fixed tokens, using String.Replace, which is case-sensitive.
        ''' %appdata% or any other environment variable is left as it is. For example, %APPDATA%\X
        ''' becomes the ApplicationData folder followed by \X.
        ''' </summary>
        Private Function RemplazarVarEntorno(ByVal original As String) As String
            original = original.Replace("%ALLUSERSPROFILE%", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
            original = original.Replace("%APPDATA%", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
            ' Resolves to the folder of the currently loaded configuration file. For instance, a
            ' path of D:\Cfg\Config.xml makes %CURRENTCONFIGFILEFOLDER%\a.xml into D:\Cfg\a.xml.
            original = original.Replace("%CURRENTCONFIGFILEFOLDER%", System.IO.Path.GetDirectoryName(_PathDelFicheroDeConfiguracion))
            Return original
        End Function


#End Region

#Region "Escaner"
        ''' <summary>
        ''' Reads Escaner/Escaner with no existence check and no default, so that entry must already
        ''' be in the loaded file.
        ''' </summary>
        Public Function GetEscanerNombre() As String
            Return _SistemaDeConfiguracion.LeerValorDeConfiguracion("Escaner", "Escaner").Valor
        End Function

        Public Sub SetEscanerNombre(ByVal Nombre As String)
            ' Changes the stored scanner name in memory only.
            _SistemaDeConfiguracion.LeerValorDeConfiguracion("Escaner", "Escaner").Valor = Nombre
        End Sub

        Public Function GetEscanerLampara() As Integer
            ' CInt converts the stored text, so "0" gives 0, and text that is not numeric raises
            ' an InvalidCastException to the caller.
            Return CInt(_SistemaDeConfiguracion.LeerValorDeConfiguracion("Escaner", "Lampara").Valor)
        End Function

        Public Sub SetEscanerLampara(ByVal IntValor As Integer)
            ' The integer is stored as its decimal text, which GetEscanerLampara converts back
            ' with CInt.
            _SistemaDeConfiguracion.LeerValorDeConfiguracion("Escaner", "Lampara").Valor = Trim(IntValor.ToString)
        End Sub


        ''' <summary>
        ''' Adds Escaner/Lampara with value "0" only when it is missing, and does not save. The
        ''' description comes before the value here because CrearValorDeConfiguracion takes
        ''' Descripcion before Valor.
        ''' </summary>
        Friend Sub CrearLamparaEscaner()
            CrearValorDeConfiguracion("Escaner", "Lampara", "Si tiene lampara el escáner", "0", Nothing)
        End Sub

#End Region

#Region "Configuracion generica"
        ''' <summary>
        ''' Returns True only when it created the section, and False when the section already
        ''' existed. The new section is not saved.
        ''' </summary>
        Private Function CrearSeccion(ByVal nombreSeccion As String, ByVal Descripcion As String) As Boolean
            If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion(nombreSeccion) Then
                _SistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración(nombreSeccion, Descripcion)
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Adds the value only if it is absent, and returns whether it did. Note the argument
        ''' order: this method takes Descripcion before Valor, but it passes them to
        ''' AnadirNuevoValorDeConfiguracion as Valor, then Descripcion.
        ''' </summary>
        Private Function CrearValorDeConfiguracion(ByVal NombreSeccion As String, ByVal NombreValor As String, ByVal Descripcion As String, ByVal Valor As String, ByVal DatosAdicionales As String) As Boolean
            If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion(NombreSeccion, NombreValor) Then
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion(NombreSeccion, NombreValor, Valor, Descripcion, DatosAdicionales)
                Return True
            Else
                Return False
            End If
        End Function

#End Region

#Region "Configuracion Personalizada"
        ''' <summary>
        ''' Pure existence check that creates nothing, unlike LeerClavePersonalizada.
        ''' </summary>
        Public Function ExisteSeccionPersonalizada(ByVal seccion As String) As Boolean
            Return _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion(seccion)
        End Function


        ''' <summary>
        ''' Pure existence check for a key inside a section that creates nothing.
        ''' </summary>
        Public Function ExisteClavePersonalizada(ByVal seccion As String, ByVal clave As String) As Boolean
            Return _SistemaDeConfiguracion.ExisteValorDeConfiguracion(seccion, clave)
        End Function

        ''' <summary>
        ''' Reading an unknown section or key creates it, marked as generated at run time. The
        ''' additions stay in memory until the next save.
        ''' </summary>
        Public Function LeerClavePersonalizada(ByVal seccion As String, ByVal clave As String) As String
            If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion(seccion) Then
                _SistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración(seccion, "Generada en tiempo de ejecución")
            End If
            If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion(seccion, clave) Then
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion(seccion, clave, "", "Generada en tiempo de ejecución", String.Empty)
                ' A newly created key returns an empty string directly rather than going through
                ' expansion.
                Return String.Empty
            Else
                ' Existing values are returned with the three supported tokens expanded.
                Return RemplazarVarEntorno(_SistemaDeConfiguracion.LeerValorDeConfiguracion(seccion, clave).Valor)
            End If
        End Function

        ''' <summary>
        ''' Creates the section and key if needed, then sets the value. Nothing is written to disk
        ''' here.
        ''' </summary>
        Public Sub CambiarClavePersonalizada(ByVal seccion As String, ByVal clave As String, ByVal NuevoValor As String)
            If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion(seccion) Then
                _SistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración(seccion, "Generada en tiempo de ejecución")
            End If
            If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion(seccion, clave) Then
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion(seccion, clave, NuevoValor, "Generada en tiempo de ejecución", String.Empty)
            End If
            ' Runs in both branches, so a newly added key ends up with NuevoValor just as an
            ' existing one does.
            _SistemaDeConfiguracion.LeerValorDeConfiguracion(seccion, clave).Valor = NuevoValor
        End Sub


#End Region

#Region "Localizacion"
        ''' <summary>
        ''' Stores "EN" through SetLocalizacion. The change is in memory only, and GetLocalizacion
        ''' returns it afterwards.
        ''' </summary>
        Public Sub SetLocalizacionEnIngles()
            SetLocalizacion("EN")
        End Sub

        ''' <summary>
        ''' Stores "ES" through SetLocalizacion, in memory only.
        ''' </summary>
        Public Sub SetLocalizacionEnCastellano()
            SetLocalizacion("ES")
        End Sub

        ''' <summary>
        ''' When the Localizacion section is missing, it is created in memory with Lang set to "ES",
        ''' and "ES" is returned without saving.
        ''' </summary>
        Public Function GetLocalizacion() As String
            If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion("Localizacion") Then
                SetLocalizacion("ES")
                Return "ES"
            End If
            ' When the section exists, the stored Lang is returned as it is, without expansion or
            ' case changes.
            Return _SistemaDeConfiguracion.LeerValorDeConfiguracion("Localizacion", "Lang").Valor
        End Function

        ''' <summary>
        ''' Creates the section and the Lang key as needed, or overwrites Lang when it already
        ''' exists.
        ''' </summary>
        Private Sub SetLocalizacion(ByVal lang As String)
            If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion("Localizacion") Then
                _SistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración("Localizacion", "Localizacion de Mensajes")
            End If
            If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion("Localizacion", "Lang") Then
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("Localizacion", "Lang", lang, "Location", String.Empty)
            Else
                _SistemaDeConfiguracion.LeerValorDeConfiguracion("Localizacion", "Lang").Valor = lang
            End If
        End Sub

#End Region

#Region "Formulario con imagen espera reverso en escaner de cama plana manual"
        ''' <summary>
        ''' Returns the message text, seeding a localized default the first time and saving only if
        ''' something was added.
        ''' </summary>
        Public Function GetTextoMensajeFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual() As String
            Dim guardar As Boolean
            Dim defaultValue As String
            ' Only an exact "ES" picks the Spanish default, so "EN" or any other code gets the
            ' English text. This call may itself create the Localizacion section.
            If GetLocalizacion() = "ES" Then
                defaultValue = "Dele la vuelta al documento y pulse Aceptar"
            Else
                defaultValue = "Turn the document and click OK"
            End If
            ' guardar collects whether the section or the key was added, so the file is written at
            ' most once per call and not at all when both already exist.
            guardar = False
            If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual") Then
                _SistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "Formulario con una imagen y descripción, representativo de la necesidad de dar la vuelta al documento, que se mostrará, en lugar de presentar el mensaje simple, si se establece a True la propiedad EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso de la clase Procesar y solamente si el origen de papel está establecido a Cama Plana Manual")
                guardar = True
            End If
            If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoMensaje") Then
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoMensaje", defaultValue, "Mensaje descriptivo", String.Empty)
                guardar = True
            End If
            If guardar Then
                GuardarCambiosDeConfiguracion()
            End If
            ' The stored text is returned as it is, with no token expansion, unlike the path
            ' getters.
            Return _SistemaDeConfiguracion.LeerValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoMensaje").Valor
        End Function

        ''' <summary>
        ''' Creates the section if needed, then adds or overwrites TextoMensaje. The change stays in
        ''' memory.
        ''' </summary>
        Public Sub SetTextoMensajeFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(ByVal mensaje As String)
            If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual") Then
                _SistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "Formulario con una imagen y descripción, representativo de la necesidad de dar la vuelta al documento, que se mostrará, en lugar de presentar el mensaje simple, si se establece a True la propiedad EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso de la clase Procesar y solamente si el origen de papel está establecido a Cama Plana Manual")
            End If
            If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoMensaje") Then
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoMensaje", mensaje, "Mensaje descriptivo", String.Empty)
            Else
                _SistemaDeConfiguracion.LeerValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoMensaje").Valor = mensaje
            End If
        End Sub

        ''' <summary>
        ''' Same seed-then-read flow as the message getter, with default "Aceptar" for ES and "OK"
        ''' otherwise, under key TextoBoton.
        ''' </summary>
        Public Function GetTextoBotonFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual() As String
            Dim guardar As Boolean
            Dim defaultValue As String
            If GetLocalizacion() = "ES" Then
                defaultValue = "Aceptar"
            Else
                defaultValue = "OK"
            End If

            guardar = False
            If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual") Then
                _SistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "Formulario con una imagen y descripción, representativo de la necesidad de dar la vuelta al documento, que se mostrará, en lugar de presentar el mensaje simple, si se establece a True la propiedad EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso de la clase Procesar y solamente si el origen de papel está establecido a Cama Plana Manual")
                guardar = True
            End If
            If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoBoton") Then
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoBoton", defaultValue, "Texto del Botón", String.Empty)
                guardar = True
            End If
            If guardar Then
                GuardarCambiosDeConfiguracion()
            End If
            Return _SistemaDeConfiguracion.LeerValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoBoton").Valor
        End Function

        ''' <summary>
        ''' Adds or overwrites TextoBoton in memory only.
        ''' </summary>
        Public Sub SetTextoBotonFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(ByVal texto As String)
            If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual") Then
                _SistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "Formulario con una imagen y descripción, representativo de la necesidad de dar la vuelta al documento, que se mostrará, en lugar de presentar el mensaje simple, si se establece a True la propiedad EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso de la clase Procesar y solamente si el origen de papel está establecido a Cama Plana Manual")
            End If
            If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoBoton") Then
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoBoton", texto, "Texto del Botón", String.Empty)
            Else
                _SistemaDeConfiguracion.LeerValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "TextoBoton").Valor = texto
            End If
        End Sub

        ''' <summary>
        ''' Returns the background image path, seeding a default based on the installation folder
        ''' read from the registry.
        ''' </summary>
        Public Function GetRutaImagenFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual() As String
            Dim guardar As Boolean
            Dim defaultValue, nombreDefaultValue As String
            Dim rutaInstalacion As String
            nombreDefaultValue = "FondoFormularioEsperaReversoEscanerOrigenCamaPlanaManual.png"
            ' Registry.GetValue returns "" when the PATH value is missing and Nothing when the key
            ' is missing. CStr turns Nothing into "", and Path.Combine("", name) returns just the
            ' file name, so without a registry entry the default is the bare
            ' FondoFormularioEsperaReversoEscanerOrigenCamaPlanaManual.png.
            rutaInstalacion = IO.Path.Combine(CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\LorviVex\DigiIdentidad\", "PATH", "")), nombreDefaultValue)
            defaultValue = rutaInstalacion

            guardar = False
            If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual") Then
                _SistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "Formulario con una imagen y descripción, representativo de la necesidad de dar la vuelta al documento, que se mostrará, en lugar de presentar el mensaje simple, si se establece a True la propiedad EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso de la clase Procesar y solamente si el origen de papel está establecido a Cama Plana Manual")
                guardar = True
            End If
            If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "RutaImagen") Then
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "RutaImagen", defaultValue, "Ruta de la imagen de fondo del formulario", String.Empty)
                guardar = True
            End If
            If guardar Then
                GuardarCambiosDeConfiguracion()
            End If
            ' Returned without token expansion, so a stored %APPDATA% stays literal in the result.
            Return _SistemaDeConfiguracion.LeerValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "RutaImagen").Valor
        End Function

        ''' <summary>
        ''' Adds or overwrites RutaImagen in memory only.
        ''' </summary>
        Public Sub SetRutaImagenFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(ByVal ruta As String)
            If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual") Then
                _SistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "Formulario con una imagen y descripción, representativo de la necesidad de dar la vuelta al documento, que se mostrará, en lugar de presentar el mensaje simple, si se establece a True la propiedad EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso de la clase Procesar y solamente si el origen de papel está establecido a Cama Plana Manual")
            End If
            If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "RutaImagen") Then
                _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "RutaImagen", ruta, "Ruta de la imagen de fondo del formulario", String.Empty)
            Else
                _SistemaDeConfiguracion.LeerValorDeConfiguracion("FormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual", "RutaImagen").Valor = ruta
            End If
        End Sub

#End Region



        ''' <summary>
        ''' Maps common Spanish and English truthy words to True and everything else, including
        ''' Nothing, to False. For example, "YES" or "Sí" gives True, and "2" or "" gives False.
        ''' </summary>
        Public Function BoolFromStr(ByVal strValor As String) As Boolean
            Dim blnCorrecto As Boolean = False

            If strValor Is Nothing Then
                blnCorrecto = False
            Else
                ' ToLower uses the current culture, so "Sí" becomes "sí" and matches the accented
                ' case.
                Select Case strValor.ToLower
                    Case "1", "-1", "true", "verdadero", "si", "sí", "yes"
                        blnCorrecto = True
                    Case "0", "false", "falso", "no"
                        blnCorrecto = False

                    ' Any unrecognised text falls through to False, so there is no way to tell a
                    ' bad value from an explicit false.
                    Case Else
                        blnCorrecto = False
                End Select
            End If

            Return blnCorrecto
        End Function

    End Module
End Namespace
