' Keeps the updater's settings in one per-user XML file. The module constructor loads that file
' into a SistemaDeConfiguracion the first time any member is used. The getters and setters then
' read or change values in the "Actualizaciones" section through that shared object, and every
' change is saved to disk immediately. The program version comes from the installed executable,
' whose folder is read from the machine registry, and it replaces the stored version whenever it
' can be read.
Imports System.IO

Namespace Configuracion
Public Module Configuracion
    Friend Const C_RutaConfiguracion As String = "Lorvivex\DigiIdentidad\"
    Public Property PathDelFicheroDeConfiguracion As String
    Private _SistemaDeConfiguracion As SistemaDeConfiguracion
    ''' <summary>
    ''' Runs once, before the first use of any module member. The file must already exist, because
    ''' loading throws FileNotFoundException otherwise, and an exception here reaches callers
    ''' wrapped in a TypeInitializationException.
    ''' </summary>
    Sub New()
        ' This is a per-user path, for example
        ' %APPDATA%\Lorvivex\DigiIdentidad\ConfigActualizaciones.xml.
        PathDelFicheroDeConfiguracion = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), C_RutaConfiguracion + "ConfigActualizaciones.xml")
        _SistemaDeConfiguracion = New SistemaDeConfiguracion
        _SistemaDeConfiguracion.CargarDesdeArchivo(_PathDelFicheroDeConfiguracion)
        ' Called for its side effect: it refreshes and saves the stored program version at
        ' startup.
        GetVersionPrograma()
    End Sub

    Public Sub GuardarCambiosDeConfiguracion()
        _SistemaDeConfiguracion.GuardarAArchivo(PathDelFicheroDeConfiguracion)
    End Sub

    Public Function RutaCarpetaAplicacion() As String
        Dim path As String = My.Application.Info.DirectoryPath
        ' Adds a trailing backslash so callers can append a file name directly, e.g. "C:\App"
        ' becomes "C:\App\".
        If Not path.EndsWith("\") Then path = path + "\"
        Return path
    End Function

    ''' <summary>
    ''' Returns True only when the section was absent and has been added; an existing section is
    ''' left as it is, and nothing is saved here.
    ''' </summary>
    Private Function CrearSeccion(nombreSeccion As String, Descripcion As String) As Boolean
        If Not _SistemaDeConfiguracion.ExisteSeccionDeConfiguracion(nombreSeccion) Then
            _SistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración(nombreSeccion, Descripcion)
            Return True
        Else
            Return False
        End If
    End Function

    Private Function CrearValorDeConfiguracion(NombreSeccion As String, NombreValor As String, Descripcion As String, Valor As String, DatosAdicionales As String) As Boolean
        If Not _SistemaDeConfiguracion.ExisteValorDeConfiguracion(NombreSeccion, NombreValor) Then
            _SistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion(NombreSeccion, NombreValor, Valor, Descripcion, DatosAdicionales)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function GetActualizacionesAutomaticas() As Integer
        ' Throws if the section or key is missing, and CInt requires the stored text to be
        ' numeric.
        Dim val As IValorDeConfiguracion = _SistemaDeConfiguracion.LeerValorDeConfiguracion("Actualizaciones", "ActualizacionAutomatica")
        Return CInt(val.Valor)
    End Function

    Public Sub SetActualizacionesAutomaticas(IntValor As Integer)
        Dim val As IValorDeConfiguracion = _SistemaDeConfiguracion.LeerValorDeConfiguracion("Actualizaciones", "ActualizacionAutomatica")
        ' Changes the shared value object in place, so the save below writes the new number.
        val.Valor = Trim(IntValor.ToString)
        GuardarCambiosDeConfiguracion()
    End Sub

    'Obtiene la versión de DigiIdentidad a partir del registro del sistema
    Private Function ObtenerVersion() As String
        Try
            ' With the empty default, a missing value gives "" rather than Nothing; any failure
            ' below turns into "0.0.0".
            Dim valueVersion As String = CType(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\LorviVex\DigiIdentidad\", "PATH", ""), String)
            If Not IsNothing(valueVersion) Then
                Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(Path.Combine(valueVersion, "Lorvivex.DigiIdentidad.DigiIdentidad.exe"))
                Return version.FileMajorPart.ToString + "." + version.FileMinorPart.ToString + "." + version.FileBuildPart.ToString
            Else
                Return "0.0.0"
            End If
        Catch ex As Exception
            Return "0.0.0"
        End Try
    End Function

    Public Function GetVersionPrograma() As String
        Dim valor As IValorDeConfiguracion = _SistemaDeConfiguracion.LeerValorDeConfiguracion("Actualizaciones", "VersionPrograma")
        Dim version As String = Trim(ObtenerVersion())
        ' "0.0.0" marks a failed lookup, so in that case the stored version is returned unchanged
        ' and nothing is saved.
        If Not String.Equals(version, "0.0.0") Then
            valor.Valor = version
            GuardarCambiosDeConfiguracion()
        End If
        Return valor.Valor
    End Function
End Module
End Namespace
