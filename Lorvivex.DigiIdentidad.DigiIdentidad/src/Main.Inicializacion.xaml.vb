' Startup half of the main ribbon window: it exposes shared command aliases and a shared window
' size, declares the per-window state the processing code reads, and builds three background
' workers on first access. The parameterless constructor runs a fixed sequence: layout, face
' buttons, configuration, licence, colour profile, splash close, ribbon and viewer wiring,
' optional folder watcher, optional SVED helper, command line, and then a prompt for pending
' doubtful files. The second constructor opens a given document with a shorter sequence and
' chooses which viewers to show. One shared colour-profile object serves both the instance setup
' and the shared scanner-colour switch. A window hook shuts the application down when it receives
' a registered message.
Imports Lorvivex.DigiIdentidad.Core
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Interop
Imports Lorvivex.DigiIdentidad.Repositorio
Imports System.IO
Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.Integracion.DigiIdentidad.Integracion
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Lorvivex.OMRAcuses

''' <summary>
''' La base de la aplicación. Busca crear aqui, en primera instancia los objetos necesarios
''' usados en aplicación, por ejemplo la factoria de tipos de documento
''' </summary>
''' <remarks></remarks>
Partial Public Class Main
    Inherits System.Windows.Controls.Ribbon.RibbonWindow

#Region "Variables y eventos a nivel de toda la aplicación"
    ''' <summary>
    ''' Shared aliases of the MainCommands instances; the constructor runs the doubtful-files
    ''' command through Main.ProcesarDudososCommand.
    ''' </summary>
    Public Shared ShowImageInfoCommand As ICommand = MainCommands.ShowImageInfoCommand
    Public Shared AlternarCarasCommand As ICommand = MainCommands.AlternarCarasCommand
    Public Shared OCRCommand As ICommand = MainCommands.OCRCommand
    Public Shared OMRCommand As ICommand = MainCommands.OMRCommand
    Public Shared DigitalizarSinProcesarCommand As ICommand = MainCommands.DigitalizarSinProcesarCommand
    Public Shared ProcesarArchivoCommand As ICommand = MainCommands.ProcesarArchivoCommand
    Public Shared ProcesarCarpetaCommand As ICommand = MainCommands.ProcesarCarpetaCommand
    Public Shared SaveASCommand As ICommand = MainCommands.SaveAsCommand
    Public Shared SaveCommand As ICommand = MainCommands.SaveCommand
    Public Shared CloseDocumentCommand As ICommand = MainCommands.CloseDocumentCommand

    Public Shared OpenDocumentCommand As ICommand = MainCommands.OpenDocumentCommand
    Public Shared PrintDocumentCommand As ICommand = MainCommands.PrintDocumentCommand
    Public Shared DocumentoAnteriorCommand As ICommand = MainCommands.DocumentoAnteriorCommand
    Public Shared DocumentoSiguienteCommand As ICommand = MainCommands.DocumentoSiguienteCommand
    Public Shared ProcesarEscanerCommand As ICommand = MainCommands.ProcesarEscanerCommand
    Public Shared ProcesarDudososCommand As ICommand = MainCommands.ProcesarDudososCommand
    Public Shared DarAltaManual As ICommand = MainCommands.DarAltaManual
    ''' <summary>
    ''' Shared, so every Main instance reads and writes the same width; the accessors only pass the
    ''' value through to the backing field.
    ''' </summary>
    Public Shared Property AnchoVentanaMain() As Double
        Get
            Return _AnchoVentanaMain
        End Get
        Set(value As Double)
            _AnchoVentanaMain = value
        End Set
    End Property
    Public Shared Property AltoVentanaMain() As Double
        Get
            Return _AltoVentanaMain
        End Get
        Set(value As Double)
            _AltoVentanaMain = value
        End Set
    End Property

    ''' <summary>
    ''' One shared profile object for the whole process, so the instance setup and the shared
    ''' SetNexoEscanColor act on the same profile name and state.
    ''' </summary>
    Friend Shared WithEvents perfilesColores As New NtnColores

    ''' <summary>
    ''' These paths are computed once, when the instance is built, from the application folder at
    ''' that moment.
    ''' </summary>
    Private Property RutaDiccionario As String = ModOpcionesCarpetas.RutaCarpetaAplicacion() & "Lorvivex.DigiIdentidad.EditorDeDiccionarios.exe"

    Private Property RutaManualUsuario As String = ModOpcionesCarpetas.RutaCarpetaAplicacion() & "\Ayuda\ManualdeUsuario.pdf"
    Private Property RutaManualUsuarioIngles As String = ModOpcionesCarpetas.RutaCarpetaAplicacion() & "\Help\DigiIdentidad-User-Guide.pdf"

    ''' <summary>
    ''' Roaming application-data folder of the current user, plus a Lorvivex subfolder.
    ''' </summary>
    Private Property RutaConfiguracionUsuario As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Lorvivex"

    Private Property FactoriaImagenCorporativa As Object = New FactoriaImagenCorporativa
    Friend Property DigiIdentidad As New ntnIdentidad
    ''' <summary>
    ''' Starts as Desconocido, meaning no particular document type has been chosen.
    ''' </summary>
    Friend Property LeerTipoDocEspecifico As ntnTipoDocumento = ntnTipoDocumento.Desconocido
    Friend Property ContadorIdentidad As Integer = 0
    Friend Property DocumentoAbierto As Integer = 0
    Friend Property NumtotalDoc As Integer = 0
    Friend Property DocActual As ntnDocumentoIdentidad
    ''' <summary>
    ''' One flag per input source (scanner, single file, folder); all start False.
    ''' </summary>
    Friend Property bEstoyProcesandoDesdeEscaner As Boolean = False
    Friend Property bEstoyProcesandoDesdeArchivo As Boolean = False
    Friend Property bEstoyProcesandoDesdeCarpeta As Boolean = False

    Friend Shared Property EstoyProcesandoManual As Boolean

    Friend Property ZonaAreaAnverso As ZonaImagenInches = Nothing
    Friend Property ZonaAreaReverso As ZonaImagenInches = Nothing
    Friend Property AbrirDNIHelper As AbrirVisorDNIHelper
    Friend Property VerficiarSved As ValidarFoxIdHelper

    ''' <summary>
    ''' Lazy: the first Get creates the worker, attaches the three handlers and enables progress
    ''' reports and cancellation. Set only stores the value, so a worker assigned from outside keeps
    ''' whatever handlers it already has, and assigning Nothing makes the next Get build a fresh
    ''' wired worker.
    ''' </summary>
    Friend Property backgroundWorker As BackgroundWorker
        Get
            If _backgroundWorker Is Nothing Then
                _backgroundWorker = New BackgroundWorker
                AddHandler _backgroundWorker.DoWork, AddressOf backgroundWorker_DoWork
                AddHandler _backgroundWorker.ProgressChanged, AddressOf backgroundWorker_ProgressChanged
                AddHandler _backgroundWorker.RunWorkerCompleted, AddressOf backgroundWorker_RunWorkerCompleted
                _backgroundWorker.WorkerReportsProgress = True
                _backgroundWorker.WorkerSupportsCancellation = True
            End If
            Return _backgroundWorker
        End Get
        Set(value As BackgroundWorker)
            _backgroundWorker = value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy pattern as backgroundWorker, wired to the scanner handlers.
    ''' </summary>
    Friend Property backgroundWorkerEscaner As BackgroundWorker
        Get
            If _backgroundWorkerEscaner Is Nothing Then
                _backgroundWorkerEscaner = New BackgroundWorker
                AddHandler _backgroundWorkerEscaner.DoWork, AddressOf backgroundWorkerEscaner_DoWork
                AddHandler _backgroundWorkerEscaner.ProgressChanged, AddressOf backgroundWorkerEscaner_ProgressChanged
                AddHandler _backgroundWorkerEscaner.RunWorkerCompleted, AddressOf backgroundWorkerEscaner_RunWorkerCompleted
                _backgroundWorkerEscaner.WorkerReportsProgress = True
                _backgroundWorkerEscaner.WorkerSupportsCancellation = True
            End If
            Return _backgroundWorkerEscaner
        End Get
        Set(value As BackgroundWorker)
            _backgroundWorkerEscaner = value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy pattern, wired to the handlers for scanning without processing.
    ''' </summary>
    Friend Property backgroundWorkerEscanerSinProc As BackgroundWorker
        Get
            If _backgroundWorkerEscanerSinProc Is Nothing Then
                _backgroundWorkerEscanerSinProc = New BackgroundWorker
                AddHandler _backgroundWorkerEscanerSinProc.DoWork, AddressOf backgroundWorkerEscanerSinProc_DoWork
                AddHandler _backgroundWorkerEscanerSinProc.ProgressChanged, AddressOf backgroundWorkerEscanerSinProc_ProgressChanged
                AddHandler _backgroundWorkerEscanerSinProc.RunWorkerCompleted, AddressOf backgroundWorkerEscanerSinProc_RunWorkerCompleted
                _backgroundWorkerEscanerSinProc.WorkerReportsProgress = True
                _backgroundWorkerEscanerSinProc.WorkerSupportsCancellation = True
            End If
            Return _backgroundWorkerEscanerSinProc
        End Get
        Set(value As BackgroundWorker)
            _backgroundWorkerEscanerSinProc = value
        End Set
    End Property

    Private Property consultarLicencia As New ntnConsultarEstadoLicencia

    Private Property watcher As FileSystemWatcher
    Private directoriosAProcesar As New List(Of String)
    Private Property NumArchEscuchados As Integer = 0
    Friend Property bMensajeCompletado As Boolean = True

    ''' <summary>
    ''' Relative folder name that ends in a backslash, so a file name can follow it directly.
    ''' </summary>
    Friend ReadOnly sCarpetaFotoFirmas As String = "FotoFirma\"

    Private Property FlagEstadoPrevioBotones As Boolean = True
    Private _acuseReciboHelper As New AcuseReciboHelper

#End Region

    ''' <summary>
    ''' RegisterWindowMessage returns the same identifier to every process that registers the same
    ''' string, which lets another process send this quit message; WndProc compares incoming
    ''' messages against the stored id.
    ''' </summary>
    Private Sub registerMessage()
        Me._idMessage = RegisterWindowMessage("DigiIdentidad.Quit")
    End Sub

    ''' <summary>
    ''' Needs the window's native handle: before the handle exists Handle is IntPtr.Zero and
    ''' FromHwnd returns Nothing, so AddHook would fail.
    ''' </summary>
    Private Sub setHook()
        Me._interopHelper = New WindowInteropHelper(Me)
        Dim windowSource As HwndSource
        windowSource = HwndSource.FromHwnd(Me._interopHelper.Handle)
        windowSource.AddHook(New HwndSourceHook(AddressOf Me.WndProc))
    End Sub

    Private VPRO As Boolean = True

    ''' <summary>
    ''' handled is never set, so every message, including the quit message, still reaches default
    ''' processing; both branches and the fall-through return zero.
    ''' </summary>
    Public Function WndProc(ByVal hwnd As IntPtr, ByVal msg As Integer, wParam As IntPtr, lParam As IntPtr, ByRef handled As Boolean) As IntPtr
        If msg = _idMessage Then
            Application.Current.Shutdown()
        ElseIf msg = 74 Then
            Return IntPtr.Zero
        End If

        Return IntPtr.Zero
    End Function

    ''' <summary>
    ''' In the designer the constructor returns at once, before InitializeComponent, so none of the
    ''' controls or settings below are set up there.
    ''' </summary>
    Public Sub New()
        If ComponentModel.DesignerProperties.GetIsInDesignMode(Me) Then
            Return
        End If

        Chronometer.ElapsedTime("Entrada en el constructor del main")

        ' The wait cursor stays until the splash screen has been closed.
        Me.Cursor = Input.Cursors.Wait

        Chronometer.ElapsedTime("InitializeComponent Comenzando")
        Me.InitializeComponent()
        Chronometer.ElapsedTime("InitializeComponent finalizado")

        ' La inicialización de los botones de 1/2 caras se hace a partir
        ' del valor de configuración
        InicializarBtnVerDosCaras()

        ' Ahora comprobamos y establecemos las opciones de ajuste con la ventana
        ' principal por si ha habido algún cambio con otra versión
        ComprobarSiExisteConfiguracion()
        Chronometer.ElapsedTime("ComprobarSiExisteConfiguracion Finalizado")
        ' The licence check runs before establecerTiposDocAdicionalesSegunLicencia further down,
        ' which sets the document types offered from the licence.
        Me.ChequeoLicencia()
        Chronometer.ElapsedTime("ChequeoLicencia Finalizado")

        Me.crearPerfilColoresSiNoExiste()
        Chronometer.ElapsedTime("crearPerfilColoresSiNoExiste Finalizado")

        ' Cerrar splash screen
        Me.CerrarSplashScreen()
        Chronometer.ElapsedTime("CerrarSplashScreen Cerrada")

        ' Set the cursor back to Arrow
        Me.Cursor = Cursors.Arrow

        ' Rellenado imágenes, opresión según el tamaño de la pantalla y demás detalles cosméticos
        ' inclusión del ribbon
        InicializacionVisibilidadBotones()
        LookAndFeel()

        ' por defecto sólo el pasaporte aparecerá, en función de tener licencia, aparecerá tb el DNI
        establecerTiposDocAdicionalesSegunLicencia()
        ' Viewer synchronisation and the rectangle events of both faces are set up only in this
        ' constructor, not in the one that receives a document.
        establecerMetodoDeSincronizacionHerramientasConGDViewers()

        EstablecerEventoRectanguloConGDViewersAnverso()
        EstablecerEventoRectanguloConGDViewersReverso()

        EstablecerEventoRibbonCambiaDeEstado()

        EstablecerEstadoInicialAcusesRecibo()

        ' The watcher is created only when automatic processing is enabled and the
        ' unprocessed-images folder path is not empty.
        If OpcionesDigitalizacion.Default.ProcesarScanSnapAutomatico Then
            Dim rutaCarpetaSinProcesar As String = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(False)
            If Not String.IsNullOrEmpty(rutaCarpetaSinProcesar) Then
                CreateWatcher(rutaCarpetaSinProcesar)
            End If
        End If

        Chronometer.ElapsedTime("Fin Constructor main")
        Chronometer.StopChrono("")
        ' VerficiarSved stays Nothing unless the SVED option is enabled, so code that uses it has
        ' to check for Nothing.
        If OpcionesSVED.Default.Activado Then
            Me.VerficiarSved = New ValidarFoxIdHelper()
        End If

        ' Command-line handling runs after all UI setup, so it finds a fully built window.
        Dim cmdline As New ManejadorLineaComando
        cmdline.Ejecutar(Me)


        'Si no se han pasado parametros por linea comando y el estado del escaner está abierto miramos si hay que procesar los dudosos.
        If Environment.GetCommandLineArgs().Count() = 1 Then
            Dim EstadoScan As New EstadoEscanIdentidad
            If EstadoScan.EstaActivado() Then

                Dim DirDudosos As String = ModOpcionesCarpetas.RutaCarpetaDudosos()

                If Not String.IsNullOrEmpty(DirDudosos) Then

                    ' GetFiles without a search option lists only the top level of the folder;
                    ' files in subfolders do not trigger the prompt.
                    Dim ListaArchivos As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = _
                                                        My.Computer.FileSystem.GetFiles(DirDudosos)
                    If ListaArchivos.Count > 0 Then
                        ' The notice is modal and its result is ignored: once it closes,
                        ' processing of the doubtful files starts anyway.
                        Dim Aviso As New VentanaAvisoHayDudososPorProcesar
                        Aviso.ShowDialog()
                        Main.ProcesarDudososCommand.Execute(Me)
                    End If
                End If


            End If
        End If

        ' Runs at the end of both constructors, after the window is initialised.
        Dim suscriptor As New SuscriptorEventoGlobal(Me)
        suscriptor.Suscribir()
    End Sub

    ''' <summary>
    ''' Opens an already built document; compared with the parameterless constructor it has no
    ''' design-mode check, timing, viewer synchronisation, rectangle events, receipt-state setup,
    ''' command-line handling or doubtful-files prompt.
    ''' </summary>
    Public Sub New(ByVal Documento As ntnDocumentoIdentidad)
        Me.Cursor = Input.Cursors.Wait
        Me.InitializeComponent()

        InicializarBtnVerDosCaras()

        ComprobarSiExisteConfiguracion()
        Me.ChequeoLicencia()
        Me.crearPerfilColoresSiNoExiste()

        ' Cerrar splash screen
        Me.CerrarSplashScreen()

        ' Set the cursor back to Arrow
        Me.Cursor = Cursors.Arrow


        ' Rellenado imágenes, opresión según el tamaño de la pantalla y demás detalles cosméticos
        ' inclusión del ribbon
        InicializacionVisibilidadBotones()
        LookAndFeel()
        EstablecerEventoRibbonCambiaDeEstado()

        If OpcionesDigitalizacion.Default.ProcesarScanSnapAutomatico Then
            Dim rutaCarpetaSinProcesar As String = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(False)
            If Not String.IsNullOrEmpty(rutaCarpetaSinProcesar) Then
                CreateWatcher(rutaCarpetaSinProcesar)
            End If
        End If

        EditorDocIdentidad.CargarDocumento(Documento)

        VisorDNI.CargarDocumento(Documento, Nothing, Nothing)
        ' Spanish ID cards and single-face mode show only the first viewer when neither photo nor
        ' signature is output; in every other case CaraAMostrar decides. For example, a passport
        ' in two-face mode with SoloReverso shows only the second viewer, and any value other than
        ' the two single-face ones shows both.
        If Documento.TipoDeDocumento = ntnTipoDocumento.DNI_ESPANYOL OrElse
            OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
            If OpcionesFormatoSalida.Default.ObtenerFoto = False AndAlso OpcionesFormatoSalida.Default.ObtenerFirma = False Then
                VisorDNI.MostrarSoloVisor1()
            Else
                If OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloAnverso Then
                    VisorDNI.MostrarSoloVisor1()
                ElseIf OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloReverso Then
                    VisorDNI.MostrarSoloVisor2()
                Else
                    VisorDNI.MostrarAmbosVisores()
                End If
            End If
        Else
            If OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloAnverso Then
                VisorDNI.MostrarSoloVisor1()
            ElseIf OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloReverso Then
                VisorDNI.MostrarSoloVisor2()
            Else
                VisorDNI.MostrarAmbosVisores()
            End If
        End If

        ' Here the licensed document types are set after the document is loaded, whereas the
        ' parameterless constructor sets them before wiring the viewers.
        establecerTiposDocAdicionalesSegunLicencia()

        Dim suscriptor As New SuscriptorEventoGlobal(Me)
        suscriptor.Suscribir()

    End Sub

    ''' <summary>
    ''' A CaraAMostrar value other than these three leaves all three buttons unchecked.
    ''' </summary>
    Private Sub InicializarBtnVerDosCaras()
        Select Case OpcionesGeneral.Default.CaraAMostrar
            Case NtnCarasAMostar.AmbasCaras
                BtnVerDosCaras.IsChecked = True
            Case NtnCarasAMostar.SoloAnverso
                BtnVerAnverso.IsChecked = True
            Case NtnCarasAMostar.SoloReverso
                BtnVerReverso.IsChecked = True
        End Select
    End Sub

    ''' <summary>
    ''' Loads the current profile if it exists; otherwise it saves the current colours under that
    ''' name, so the profile exists from then on. The combo is then filled and the current profile
    ''' selected before the colours are applied to the configuration.
    ''' </summary>
    Private Sub crearPerfilColoresSiNoExiste()
        If perfilesColores.ExistePerfil(perfilesColores.NombrePerfil) Then
            perfilesColores.CargarPerfil(perfilesColores.NombrePerfil, True)
        Else
            perfilesColores.GuardarPerfilActual((perfilesColores.NombrePerfil), True)
        End If

        CmbPerfiles.ItemsSource = perfilesColores.ObtenerListaPerfiles()
        CmbPerfiles.SelectedItem = perfilesColores.NombrePerfil

        perfilesColores.CargarAConfiguracionActual()

    End Sub

    ''' <summary>
    ''' Shared, so it cannot reach CmbPerfiles: it changes the shared profile name according to the
    ''' scanner state, loads or creates that profile as crearPerfilColoresSiNoExiste does, and
    ''' applies it, but the combo keeps showing the old selection.
    ''' </summary>
    Public Shared Sub SetNexoEscanColor()

        Dim EstadoEscan As New EstadoEscanIdentidad
        If EstadoEscan.EstaActivado() Then
            perfilesColores.NombrePerfil = "Azules"
        Else
            perfilesColores.NombrePerfil = "De Fábrica"
        End If
        If perfilesColores.ExistePerfil(perfilesColores.NombrePerfil) Then

            perfilesColores.CargarPerfil(perfilesColores.NombrePerfil, True)
        Else

            perfilesColores.GuardarPerfilActual((perfilesColores.NombrePerfil), True)
        End If

        perfilesColores.CargarAConfiguracionActual()

    End Sub

End Class
