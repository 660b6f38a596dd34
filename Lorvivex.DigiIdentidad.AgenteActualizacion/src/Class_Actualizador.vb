' Wraps an updater object around an XML settings file and exposes a version check, an on-demand
' update, opening the check page, changing the wait period and showing the main form, each
' reporting a ResultadoActualizador code and message. The settings file lives in the common
' application-data folder for users in an administrator-like role and in the per-user folder
' otherwise. For the per-user case, values from the common file are merged into the user's copy on
' each lookup, and a missing file is created from an embedded template. Construction compares
' major versions and may ask the license control, which can block later checks and turn automatic
' updates off. Most public methods rebuild the shared Actualizador from the current file path
' before using it.
Imports System.Xml
Imports System.Threading
Imports System.IO


Public Class ntnActualizador

#Region ". Variables locales"

    ''' <summary>
    ''' Shared by every method below; ComprobarVersion, AbrirPaginaComprobacion and SetPeriodoEspera
    ''' replace it with a fresh instance, so it always reflects the settings file as last resolved.
    ''' </summary>
    Friend Property Actualizador As Class_Actualizador
    ''' <summary>
    ''' The same file name is used in both the common and the per-user folder, which is what lets
    ''' the per-user copy be merged from the common one.
    ''' </summary>
    Friend Const C_ArchivoActualizacion As String = "Updater.xml"
    ''' <summary>
    ''' Starts True and is set False only by the constructor when the license refuses a
    ''' major-version upgrade; ComprobarVersion and MostrarFormPrincipal read it.
    ''' </summary>
    Private permisoLicenciaActualizarAVersionMayor As Boolean = True

#End Region

#Region ". Constructor"

    Public Sub New()
        Actualizador = New Class_Actualizador(ObtenerArchivoActualizacion)
    
        ' The major-version comparison only runs when the updater reports an available version;
        ' otherwise the license is never consulted.
        If Actualizador.ComprobarVersion() Then
            'Para ver si existe una versión del programa superior
            Dim versionMayorSistema As Integer = CType(Actualizador.Actualizacion.Version.Split("."c)(0), Integer)
            Dim versionMayorLicencia = CType(Actualizador.Version.Split("."c)(0), Integer)

            ' Example: available 7.x against installed 6.x asks the license; 6.4 against 6.1 does
            ' not, so minor updates never need permission.
            If versionMayorSistema > versionMayorLicencia Then
                Dim controlLicencias = New ControlLicencias()
                controlLicencias.SolicitudActualización()

                ' The return value of SolicitudActualización is not used; the decision is read
                ' from EstadoLicencia afterwards.
                If Not EstadoLicencia.PermisoActualizacion Then
                    permisoLicenciaActualizarAVersionMayor = False
                    ' Writing 0 here, before the check below reads the setting, keeps the
                    ' automatic check from starting when the license refused.
                    Configuracion.Configuracion.SetActualizacionesAutomaticas(0)
                End If
            End If
        End If

        ' Only the value 1 starts the automatic check; any other stored value leaves updates to
        ' the on-demand methods.
        If (Configuracion.Configuracion.GetActualizacionesAutomaticas = 1) Then 'automatico
            Actualizador.ComprobacionAutomatica()
        End If


    End Sub

#End Region

#Region ". Metodos"

    '''<summary>
    '''Nos indica si esta autentificado con permisos de administrador
    '''</summary>
    Friend Function usuarioEsAdministradorDeWindows() As Boolean
        ' Loads the current Windows identity so the role checks below test the logged-on account
        ' rather than a default principal.
        My.User.InitializeWithWindowsUser()
        If My.User.IsAuthenticated Then
            ' Any one of the three roles is enough; such users read and write the common settings
            ' file directly.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) OrElse
               My.User.IsInRole(ApplicationServices.BuiltInRole.PowerUser) OrElse
               My.User.IsInRole(ApplicationServices.BuiltInRole.SystemOperator) Then
                Return True

            End If
            Return False

        End If
        Return False

    End Function

    Private Function DirectorioConfiguracionUsuario() As String
        ' Per-user application data plus the application's subfolder; a failure in CreateDirectory
        ' is not caught here and reaches the caller.
        Dim vCarpeta As String = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "Lorvivex\DigiIdentidad\")

        If Not Directory.Exists(vCarpeta) Then
            Directory.CreateDirectory(vCarpeta)
        End If
        Return vCarpeta

    End Function

    Private Function DirectorioConfiguracionComun() As String
        ' Starts empty so that, if even the path cannot be built, callers combine the file name
        ' with an empty folder.
        Dim vCarpeta As String = ""
        Try
            ' The path is assigned before the folder is created, so when creation fails the path
            ' is still returned even though the folder may not exist.
            vCarpeta = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Lorvivex\DigiIdentidad\")

            If Not Directory.Exists(vCarpeta) Then
                Directory.CreateDirectory(vCarpeta)
            End If
        Catch ex As Exception
            'Algunas Maquinas (Windows XP) No permite crear carpetas dentro del directorio de aplicaciones comunes. Provocando esto un Fallo de acceso
        End Try
        Return vCarpeta
    End Function
    '''<summary>
    '''Devuelve la ruta del archivo de actualizacion 
    '''</summary>       
    Public Function ObtenerArchivoActualizacion() As String

        Dim sNombreArch As String
        Dim sArchivoComun As String
        'verificar si la ruta 1 tiene permisos en el xml
        Try
            ' Administrator-like users use the common file as is; everyone else gets a per-user
            ' copy refreshed from the common one.
            If usuarioEsAdministradorDeWindows() Then
                'sacar la ruta común xml
                sNombreArch = System.IO.Path.Combine(DirectorioConfiguracionComun, C_ArchivoActualizacion)
            Else
                'sacar la ruta personal del usuario xml
                sNombreArch = System.IO.Path.Combine(DirectorioConfiguracionUsuario, C_ArchivoActualizacion)
                'sacar los datos del xml común
                sArchivoComun = System.IO.Path.Combine(DirectorioConfiguracionComun, C_ArchivoActualizacion)

                ' Empty defaults mean any tag missing from the common file is skipped by the
                ' merge, leaving the user's value unchanged.
                Dim xmlX As String = String.Empty
                Dim webX As String = String.Empty
                Dim nombreX As String = String.Empty
                Dim ultimaX As String = String.Empty
                Dim rutaX As String = String.Empty
                Dim esperaX As String = String.Empty
                Dim maximoX As String = String.Empty
                Dim versionX As String = String.Empty

                'obtenerlos datos de la ruta común
                obtenerDatosXMLConf(sArchivoComun, xmlX, webX, nombreX, ultimaX, rutaX, esperaX, maximoX, versionX)
                'ponerlos en la nueva ruta
                sustituirDatosXMLConf(sNombreArch, xmlX, webX, nombreX, ultimaX, rutaX, esperaX, maximoX, versionX)


            End If
        Catch ex As Exception
            ' Any failure above, such as an unparsable date during the merge, falls back to the
            ' per-user file without merging.
            sNombreArch = System.IO.Path.Combine(DirectorioConfiguracionUsuario, C_ArchivoActualizacion)
        End Try

        ' Comprobamos que el archivo XML no existe y generamos el XML
        If (Not File.Exists(sNombreArch)) Then
            ' The merge only updates an existing file, so on the first call for a
            ' non-administrator the user file is created here from the template and only later
            ' calls copy in the common values.
            Dim objXMLDocument As New Xml.XmlDocument
            objXMLDocument.LoadXml(My.Resources.updater)
            'La fecha de la última comprobación le damos la fecha de hoy, para que no realice actualizaciones.
            objXMLDocument.DocumentElement("ULTIMACOMPROBACION").InnerText = Format(Now, "yyyyMMdd")
            ' The updater path points into the application folder, while downloads go to the
            ' per-user folder, which always exists after DirectorioConfiguracionUsuario.
            objXMLDocument.DocumentElement("RUTAACTUALIZADOR").InnerText = System.IO.Path.Combine(Configuracion.Configuracion.RutaCarpetaAplicacion(), "Lorvivex.DigiIdentidad.Updater.exe")
            objXMLDocument.DocumentElement("DIRECTORIODESCARGA").InnerText = DirectorioConfiguracionUsuario()
            objXMLDocument.Save(sNombreArch)

        End If
        Return sNombreArch
    End Function

    ''' <summary>
    ''' Starts as Correcto and degrades: a license refusal returns before the settings are even
    ''' read, and a negative check gives RC_NOT_DS_ACT.
    ''' </summary>
    Public Function ComprobarVersion() As ResultadoActualizador
        Dim RespAct As New ResultadoActualizador
        RespAct.Codigo = EResultadoActualizador.Correcto

        If Not permisoLicenciaActualizarAVersionMayor Then
            RespAct.Codigo = EResultadoActualizador.RC_NOT_PERMISO_LICENCIA
            Return RespAct
        End If

        ' Rebuilding from ObtenerArchivoActualizacion re-reads and re-merges the settings on every
        ' call, so changes made by other processes are picked up.
        Actualizador = New Class_Actualizador(ObtenerArchivoActualizacion)
        If Actualizador.ComprobarVersion() Then
            Return RespAct
        End If
        RespAct.Codigo = EResultadoActualizador.RC_NOT_DS_ACT
        Return RespAct

    End Function

    Public Function ActualizarVersion() As ResultadoActualizador
        Dim respAct As New ResultadoActualizador
        respAct.Codigo = EResultadoActualizador.Correcto
        ' Calling ComprobarVersion also replaces Actualizador, so the update below runs on the
        ' instance that just confirmed a newer version.
        If ComprobarVersion.Codigo = EResultadoActualizador.Correcto Then
            Dim nRespuesta As Integer = Actualizador.ActualizarBajoDemanda(True, True)

            ' A positive result is an error number; CasoExcepcion turns it into the text returned
            ' to the caller.
            If nRespuesta > 0 Then
                respAct.Codigo = EResultadoActualizador.General
                respAct.Texto = Actualizador.CasoExcepcion(nRespuesta)

            End If
        End If

        Return respAct
    End Function

    Public Function AbrirPaginaComprobacion() As ResultadoActualizador
        Dim respAct As New ResultadoActualizador
        respAct.Codigo = EResultadoActualizador.Correcto

        Actualizador = New Class_Actualizador(ObtenerArchivoActualizacion)

        ' A positive return counts as failure and the updater's last exception text becomes the
        ' result message.
        If Actualizador.AbrirPaginaComprobacion() > 0 Then
            respAct.Codigo = EResultadoActualizador.General
            respAct.Texto = Actualizador.UltimaExcepcion
        End If

        Return respAct
    End Function

    ''' <summary>
    ''' UInt16 limits the period to 0 through 65535 days; the updater decides whether the change
    ''' succeeds.
    ''' </summary>
    Public Function SetPeriodoEspera(nDias As UInt16) As ResultadoActualizador
        Dim respAct As New ResultadoActualizador
        respAct.Codigo = EResultadoActualizador.Correcto

        Actualizador = New Class_Actualizador(ObtenerArchivoActualizacion)

        If Not Actualizador.CambiarPeriodoEspera(nDias) Then
            respAct.Codigo = EResultadoActualizador.RC_NOT_CAMBIO_PERIODO_ESPERA
        End If

        Return respAct
    End Function

    Private Sub hiloAbrirFormPrincipal()
        Dim f As New FrmPrincipal(Me)
        ' Application.Run blocks this thread in the form's message loop until the form closes.
        Application.Run(f)
    End Sub

    Public Function MostrarFormPrincipal() As ResultadoActualizador
        Dim respAct As New ResultadoActualizador
        respAct.Codigo = EResultadoActualizador.Correcto

        ' A license refusal only changes the result code; the form is still shown.
        If Not permisoLicenciaActualizarAVersionMayor Then
            respAct.Codigo = EResultadoActualizador.RC_NOT_PERMISO_LICENCIA
        End If

        Dim MonotareaThread As New System.Threading.Thread(AddressOf hiloAbrirFormPrincipal)
        MonotareaThread.IsBackground = True
        ' Windows Forms needs a single-threaded apartment, which must be set before Start.
        MonotareaThread.SetApartmentState(System.Threading.ApartmentState.STA)
        MonotareaThread.Start()
        ' Join makes the call synchronous: it returns only after the form is closed; IsBackground
        ' keeps the thread from holding the process open if the process ends first.
        MonotareaThread.Join()

        Return respAct
    End Function

    ''' <summary>
    ''' Método que se encarga de obtener los datos del xml de configuración dado
    ''' </summary>
    ''' <param name="archActualizacion"> ruta del archivo XML </param>
    Private Sub obtenerDatosXMLConf(archActualizacion As String, ByRef xmlComprobacion As String, ByRef webComprobacion As String, ByRef nombrePrograma As String, ByRef ultimaComprobacion As String, ByRef rutaActualizador As String, ByRef periodoEspera As String, ByRef periodoMaximo As String, ByRef version As String)

        ' An empty path or missing file leaves every ByRef output untouched, so the caller's
        ' defaults remain.
        If (archActualizacion.Length > 0) Then
            If File.Exists(archActualizacion) Then
                Dim xmlDocumento As New XmlDocument
                xmlDocumento.Load(archActualizacion)
                ' Only direct children of the root are read; unknown tags are ignored and a
                ' repeated tag keeps its last value.
                For Each nod As XmlNode In xmlDocumento.DocumentElement.ChildNodes
                    Select Case nod.Name
                        Case "XMLCOMPROBACION"
                            xmlComprobacion = nod.InnerText
                        Case "WEBCOMPROBACION"
                            webComprobacion = nod.InnerText
                        Case "NOMBREPROGRAMA"
                            nombrePrograma = nod.InnerText

                        Case "ULTIMACOMPROBACION"
                            ultimaComprobacion = nod.InnerText

                        Case "RUTAACTUALIZADOR"
                            rutaActualizador = nod.InnerText

                        Case "PERIODOESPERA"
                            periodoEspera = nod.InnerText

                        Case "PERIODOMAXIMO"
                            periodoMaximo = nod.InnerText
                        Case "VERSION"
                            version = nod.InnerText
                    End Select
                Next
            End If
        End If
    End Sub

    '''<summary>
    '''Sustituye los datos del archivo de configuracion por los obtenidos en el de configuración común
    '''</summary>
    Private Sub sustituirDatosXMLConf(archActualizacion As String, ByRef xmlComprobacion As String, ByRef webComprobacion As String, ByRef nombrePrograma As String, ByRef ultimaComprobacion As String, ByRef rutaActualizador As String, ByRef periodoEspera As String, ByRef periodoMaximo As String, ByRef version As String)
        'comprobar si se ha encontrado alguna versión superior escrita en alguna ruta
        If (archActualizacion.Length > 0) Then
            ' Only an existing user file is merged; creation is left to
            ' ObtenerArchivoActualizacion.
            If File.Exists(archActualizacion) Then
                Dim xmlDocumento As New XmlDocument
                xmlDocumento.Load(archActualizacion)

                ' Tracks whether any node changed so the file is written only when needed.
                Dim save As Boolean = False

                For Each nod As XmlNode In xmlDocumento.DocumentElement.ChildNodes
                    Select Case nod.Name
                        Case "XMLCOMPROBACION"
                            'sustituir
                            If Not String.IsNullOrEmpty(xmlComprobacion) Then
                                ' Text settings follow the common file whenever it has a
                                ' non-empty, different value.
                                If Not nod.InnerText = xmlComprobacion Then
                                    nod.InnerText = xmlComprobacion
                                    save = True
                                End If
                            End If
                        Case "WEBCOMPROBACION"
                            If Not String.IsNullOrEmpty(webComprobacion) Then
                                If Not nod.InnerText = webComprobacion Then
                                    nod.InnerText = webComprobacion
                                    save = True
                                End If
                            End If
                        Case "NOMBREPROGRAMA"
                            If Not String.IsNullOrEmpty(nombrePrograma) Then
                                If Not nod.InnerText = nombrePrograma Then
                                    nod.InnerText = nombrePrograma
                                    save = True
                                End If
                            End If
                        Case "RUTAACTUALIZADOR"
                            If Not String.IsNullOrEmpty(rutaActualizador) Then
                                If Not nod.InnerText = rutaActualizador Then
                                    nod.InnerText = rutaActualizador
                                    save = True
                                End If
                            End If
                        Case "ULTIMACOMPROBACION"
                            Dim strultimaComprobacionLocal = nod.InnerText
                            ' Both dates must be present; ParseExact throws on anything not in
                            ' yyyyMMdd form and that exception reaches the caller's handler.
                            If Not String.IsNullOrEmpty(strultimaComprobacionLocal) AndAlso
                               Not String.IsNullOrEmpty(ultimaComprobacion) Then
                                Dim dtultimaComprobacion As New Date
                                Dim dtultimaComprobacionLocal As New Date
                                dtultimaComprobacion = Date.ParseExact(ultimaComprobacion, "yyyyMMdd", Nothing)
                                dtultimaComprobacionLocal = Date.ParseExact(strultimaComprobacionLocal, "yyyyMMdd", Nothing)
                                ' The later date wins: a common date after the local one replaces
                                ' it, while an equal or earlier one leaves the local value.
                                If Date.Compare(dtultimaComprobacion, dtultimaComprobacionLocal) > 0 Then
                                    nod.InnerText = ultimaComprobacion
                                    save = True

                                End If
                            End If
                        Case "PERIODOESPERA"
                            If Not String.IsNullOrEmpty(periodoEspera) Then
                                ' Replaced only when the local value is greater, so the shorter
                                ' period wins; e.g. local "30" and common "7" leaves "7".
                                If EsMayorQue(nod.InnerText, periodoEspera) Then
                                    nod.InnerText = periodoEspera
                                    save = True
                                End If
                            End If
                        Case "PERIODOMAXIMO"
                            If Not String.IsNullOrEmpty(periodoMaximo) Then
                                If EsMayorQue(nod.InnerText, periodoMaximo) Then
                                    nod.InnerText = periodoMaximo
                                    save = True
                                End If
                            End If
                        Case "VERSION"
                            Dim versionActual = nod.InnerText

                            ' Replaced only when the common version is strictly higher. Example:
                            ' local "6.2.1" and common "6.10.0" differ at the second segment, 2 <
                            ' 10, so VersionMayor returns the common one and it is written.
                            If (Not String.IsNullOrEmpty(version)) AndAlso
                               (Not String.IsNullOrEmpty(versionActual)) AndAlso
                               (versionActual <> version) AndAlso
                               (VersionMayor(versionActual, version) = version) Then

                                nod.InnerText = version
                                save = True
                            End If
                    End Select
                Next
                ' Unchanged files are not rewritten, avoiding a write on every lookup.
                If save Then
                    xmlDocumento.Save(archActualizacion)  'Grabamos
                End If
            End If
        End If
    End Sub

    '''<summary>
    '''Compara dos valores como números si ambos lo son; si no, como texto
    '''</summary>
    Private Function EsMayorQue(valor1 As String, valor2 As String) As Boolean
        Dim n1, n2 As Integer
        ' Numeric when both parse, so "10" > "7" is true; otherwise a text comparison, where "10"
        ' > "7" is false.
        If Integer.TryParse(valor1, n1) AndAlso Integer.TryParse(valor2, n2) Then
            Return n1 > n2
        End If
        Return valor1 > valor2
    End Function

    Private Function VersionMayor(V1 As String, V2 As String) As String
        'ComparaV1, da el resultado de la primera comparada, es decir será el string que sea mayor.
        'Si son idénticos, no existe una versión mayor
        Dim sV1 As String() = V1.Split("."c)
        Dim sV2 As String() = V2.Split("."c)

        ' Compares only as many segments as the shorter version has.
        For i As Integer = 0 To System.Math.Min(sV1.Length, sV2.Length) - 1
            Try
                ' Per segment, the first numeric difference decides; a non-numeric segment makes
                ' CType throw and falls to the text comparison below.
                If CType(sV1(i), Integer) > CType(sV2(i), Integer) Then Return V1 Else If CType(sV1(i), Integer) < CType(sV2(i), Integer) Then Return V2
            Catch ex As Exception
                If sV1(i) > sV2(i) Then
                    Return V1
                ElseIf sV1(i) < sV2(i) Then
                    Return V2
                End If
            End Try
        Next
        ' An equal common prefix returns V1, e.g. "6.2" against "6.2.1" gives "6.2", so in the
        ' merge a version that only adds segments does not replace the local one.
        Return V1
    End Function

#End Region

End Class

''' <summary>
''' Result of each public updater operation: a code plus a message that is either set explicitly or
''' taken from the standard table.
''' </summary>
Public Class ResultadoActualizador

#Region ". Variables locales"
    Property arrTextoREsultado As String
    Private TextoEstandar As String = ""
    ''' <summary>
    ''' Shared by all instances and built once; a code without an entry here would make the Texto
    ''' getter throw KeyNotFoundException.
    ''' </summary>
    Private Shared ResultadoMensajes As New Dictionary(Of EResultadoActualizador, String) From
        {
        {EResultadoActualizador.Correcto, "Correcto"},
        {EResultadoActualizador.General, "Error"},
        {EResultadoActualizador.RC_CANCEL, "Operación cancelada"},
        {EResultadoActualizador.RC_NOT_DS_ACT, "No hay nuevas actualizaciones"},
        {EResultadoActualizador.RC_NOT_CAMBIO_PERIODO_ESPERA, "No se ha podido cambiar el período de espera para comprobar si hay nueva versión"},
        {EResultadoActualizador.RC_NOT_PERMISO_LICENCIA, "Su archivo de Licencia no permite actualizaciones"},
        {EResultadoActualizador.RC_CADUCADO, "Caducó su fecha de actualizaciones"}
        }

    ''' <summary>
    '''Codigo del resultado que se establece dentro de un Enumerado
    ''' </summary>
    Property Codigo As EResultadoActualizador

#End Region

#Region ". Metodos públicos"

    ''' <summary>
    '''Mensaje que se devuelve al ver el resultado de una operacion del actualizador
    ''' </summary>
    Public Property Texto As String
        Get
            ' Setting Texto to Nothing or an empty string brings back the standard message for the
            ' current Codigo.
            If String.IsNullOrEmpty(TextoEstandar) Then
                Return ResultadoMensajes(Codigo)
            Else
                Return TextoEstandar
            End If
        End Get
        Set(value As String)
            TextoEstandar = value
        End Set
    End Property

#End Region

#Region ". Constructor"

    Public Sub New()
    End Sub

#End Region

End Class
