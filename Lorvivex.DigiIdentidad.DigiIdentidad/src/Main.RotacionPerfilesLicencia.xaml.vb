' Code-behind for the main ribbon window. It handles scanner progress text, image rotation
' buttons, colour-profile selection, licence and configuration checks, and a folder watcher for
' incoming JPG files. The background scanner reports a packed progress number, which the
' ProgressChanged handler turns into status-bar text. Each rotation handler rotates the images in
' VisorDNI and then rebinds the parent split button, so that clicking the button's main part
' repeats the last rotation. Profile events from perfilesColores pass through the window's own
' events to refresh CmbPerfiles. The watcher sends created and renamed JPG events to
' ArchivoCreado, which waits for the background worker to be idle and then runs
' watcher_FileCreated on the UI thread.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Threading
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Hoteles
Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.Localization
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.DigiIdentidad.Repositorio
Imports WPFLocalizeExtension.Engine

Partial Public Class Main
    Inherits System.Windows.Controls.Ribbon.RibbonWindow

#Region "PROPIEDADES PRIVADAS "

    '-------------------------------------------------------------------------------------------
    ' Directorio utilizado para la supervision (Eventos y procesamiento)
    '-------------------------------------------------------------------------------------------
    REM Ruta del directorio a supervisar
    REM Ruta a la que se desea mover la carpeta.

#End Region

#Region "PROPIEDADES DE USUARIO"

#End Region

#Region "CONTROLES"

#End Region

#Region "Rename Files"

    ''' <summary>
    ''' Decodes one progress number into status text. Values above 1000 carry a countdown, values 1
    ''' to 4 are fixed stages, and anything else counts digitised images.
    ''' </summary>
    Private Sub backgroundWorkerEscanerSinProc_ProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        Try
            ' Countdown encoding: 1003 gives ValorPasar = 3. With EscanerRetardoCamaPlana = 10,
            ' the text shows 3 and 10. Once ValorPasar reaches the delay, a fixed message replaces
            ' it. The progress bar is left untouched in this branch.
            If e.ProgressPercentage > 1000 Then
                Dim ValorPasar As Integer
                ValorPasar = e.ProgressPercentage - 1000
                If ValorPasar < Me.DigiIdentidad.Procesar.EscanerRetardoCamaPlana Then
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoText1) + " " & ValorPasar & " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoText2) + " " & Me.DigiIdentidad.Procesar.EscanerRetardoCamaPlana
                Else
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoText3)
                End If
            Else

                ' Each stage case sets the bar to the raw value and picks its own localized
                ' message.
                Select Case e.ProgressPercentage
                    Case 1
                        progressBar.Value = e.ProgressPercentage
                        TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextIniciando)
                    Case 2
                        progressBar.Value = e.ProgressPercentage
                        TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextAbriendo)
                    Case 3
                        progressBar.Value = e.ProgressPercentage
                        TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextFijando)
                    Case 4
                        progressBar.Value = e.ProgressPercentage
                        TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextDigitalizando1)
                    ' Past the four stages, the value minus 4 is the image number: 7 shows image
                    ' 3. The bar still receives the raw value 7.
                    Case Else
                        progressBar.Value = e.ProgressPercentage
                        TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextDigitalizandoImagenes) & " " & Trim(Str(e.ProgressPercentage - 4)) & " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextDigitalizandoImagenes2)
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

    '-------------------------------------------------------------------------------------------
    'Clicado sobre el boton de cancelar de la barra de estado.
    '-------------------------------------------------------------------------------------------
    Private Sub btnCancelarProcesando_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        ' CancelAsync only requests cancellation. The worker's DoWork code must check
        ' CancellationPending and stop on its own, and the call throws if the worker does not
        ' support cancellation.
        backgroundWorker.CancelAsync()
    End Sub

    '-------------------------------------------------------------------------------------------
    ' Inicializa las variables necesarias para tratar un documento nuevo.
    '-------------------------------------------------------------------------------------------
    Public Sub ResetDocumento()
        ' A fresh ntnIdentidad drops every value read from the previous document before the
        ' viewers and info panel are cleared.
        Me.DigiIdentidad() = New ntnIdentidad
        ContadorIdentidad = 0
        EditorDocIdentidad.DescargarDocumento()
        VisorDNI.DescargarDocumento(ZonaAreaAnverso, ZonaAreaReverso)
        PanelImagenInfo.LimpiarInformacionImagen()
        TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_ResetDocumento_TextoBarraEstado)
    End Sub

    '----------------------------------------------------------------------------------------
    'Metodos de uso en el control teclado
    '----------------------------------------------------------------------------------------
    Private Sub btnSeleccionarTipoDocumento(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        ' The direct assignment assumes that only RibbonButton items are wired to this handler.
        ' Any other sender type fails the conversion.
        Dim src As System.Windows.Controls.Ribbon.RibbonButton = sender

        BtnObtenerTipoDOCSplit.Label = src.Label
        BtnObtenerTipoDOCSplit.LargeImageSource = src.LargeImageSource
        ' Tag holds the document type as text or a number. CInt turns a "3" into 3, which then
        ' drives the OCR button label.
        LeerTipoDocEspecifico = CInt(src.Tag)
        EstablecerLabelBotonOCR(LeerTipoDocEspecifico)
        ' Marking the event handled stops it from bubbling to the parent split button's own click
        ' handling.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The plain rotation handlers pass 0 as the second argument to RotarImagenes, the _Anverso
    ''' handlers pass 1, and the _Reverso handlers pass 2. The rest of each handler is identical.
    ''' </summary>
    Private Sub RibbonButton_Click_Rotate90(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            VisorDNI.RotarImagenes(RotateFlipType.Rotate90FlipNone, 0)
            e.Handled = True
            'Guardo este delegado como manejador
            Dim manejador As New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate90)
            AsociateBehaviourToRotateSplitButton(sender, manejador)

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub RibbonButton_Click_Rotate180(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try

            VisorDNI.RotarImagenes(RotateFlipType.Rotate180FlipNone, 0)
            e.Handled = True
            'Guardo este delegado como manejador
            Dim manejador As New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate180)
            AsociateBehaviourToRotateSplitButton(sender, manejador)


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub RibbonButton_Click_Rotate270(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            VisorDNI.RotarImagenes(RotateFlipType.Rotate270FlipNone, 0)
            e.Handled = True
            'Guardo este delegado como manejador
            Dim manejador As New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate270)
            AsociateBehaviourToRotateSplitButton(sender, manejador)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub RibbonButton_Click_Rotate90_Anverso(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            VisorDNI.RotarImagenes(RotateFlipType.Rotate90FlipNone, 1)
            e.Handled = True
            'Guardo este delegado como manejador
            Dim manejador As New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate90_Anverso)
            AsociateBehaviourToRotateSplitButton(sender, manejador)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub RibbonButton_Click_Rotate180_Anverso(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try

            VisorDNI.RotarImagenes(RotateFlipType.Rotate180FlipNone, 1)
            e.Handled = True
            'Guardo este delegado como manejador
            Dim manejador As New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate180_Anverso)
            AsociateBehaviourToRotateSplitButton(sender, manejador)

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub RibbonButton_Click_Rotate270_Anverso(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            VisorDNI.RotarImagenes(RotateFlipType.Rotate270FlipNone, 1)
            e.Handled = True
            'Guardo este delegado como manejador
            Dim manejador As New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate270_Anverso)
            AsociateBehaviourToRotateSplitButton(sender, manejador)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub RibbonButton_Click_Rotate90_Reverso(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            VisorDNI.RotarImagenes(RotateFlipType.Rotate90FlipNone, 2)
            e.Handled = True
            'Guardo este delegado como manejador
            Dim manejador As New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate90_Reverso)
            AsociateBehaviourToRotateSplitButton(sender, manejador)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub RibbonButton_Click_Rotate180_Reverso(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try

            VisorDNI.RotarImagenes(RotateFlipType.Rotate180FlipNone, 2)
            e.Handled = True
            'Guardo este delegado como manejador
            Dim manejador As New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate180_Reverso)
            AsociateBehaviourToRotateSplitButton(sender, manejador)


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub RibbonButton_Click_Rotate270_Reverso(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            VisorDNI.RotarImagenes(RotateFlipType.Rotate270FlipNone, 2)
            e.Handled = True
            'Guardo este delegado como manejador
            Dim manejador As New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate270_Reverso)
            AsociateBehaviourToRotateSplitButton(sender, manejador)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the parent RibbonSplitButton of the clicked item run the same handler on its main
    ''' click, and copies the item's icon and text onto it. Menu items and buttons expose their
    ''' image and caption through different properties, hence the two branches. A sender of neither
    ''' type, or one not directly inside a split button, leaves everything unchanged.
    ''' </summary>
    Private Sub AsociateBehaviourToRotateSplitButton(ByVal sender As Object, ByVal delegado As RoutedEventHandler)
        If (TypeOf sender Is System.Windows.Controls.Ribbon.RibbonMenuItem) Then
            Dim rmi As System.Windows.Controls.Ribbon.RibbonMenuItem = DirectCast(sender, System.Windows.Controls.Ribbon.RibbonMenuItem)
            Dim padre As DependencyObject = rmi.Parent

            If (TypeOf padre Is System.Windows.Controls.Ribbon.RibbonSplitButton) Then
                Dim rsb As System.Windows.Controls.Ribbon.RibbonSplitButton = DirectCast(padre, System.Windows.Controls.Ribbon.RibbonSplitButton)
                'Borrar las suscripciones
                ClearRotateSplitButtonHandlers(rsb)
                'Suscribir el delegado
                AddHandler rsb.Click, delegado
                rsb.LargeImageSource = rmi.ImageSource
                ' Header is converted to String, so a menu item whose header is not text raises an
                ' error that the calling handler's Catch shows.
                rsb.Label = CType(rmi.Header, String)
            End If
        End If
        If (TypeOf sender Is System.Windows.Controls.Ribbon.RibbonButton) Then
            Dim rmi As System.Windows.Controls.Ribbon.RibbonButton = DirectCast(sender, System.Windows.Controls.Ribbon.RibbonButton)
            Dim padre As DependencyObject = rmi.Parent

            If (TypeOf padre Is System.Windows.Controls.Ribbon.RibbonSplitButton) Then
                Dim rsb As System.Windows.Controls.Ribbon.RibbonSplitButton = DirectCast(padre, System.Windows.Controls.Ribbon.RibbonSplitButton)
                'Borrar las suscripciones
                ClearRotateSplitButtonHandlers(rsb)
                'Suscribir el delegado
                AddHandler rsb.Click, delegado
                rsb.LargeImageSource = rmi.LargeImageSource
                rsb.Label = rmi.Label
            End If

        End If
    End Sub

    ''' <summary>
    ''' RemoveHandler with a newly built delegate still works, because delegates compare equal when
    ''' they target the same instance and method. Removing a handler that is not subscribed does
    ''' nothing, so all nine can be removed blindly.
    ''' </summary>
    Private Sub ClearRotateSplitButtonHandlers(ByVal splitbutton As System.Windows.Controls.Ribbon.RibbonSplitButton)
        RemoveHandler splitbutton.Click, New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate180)
        RemoveHandler splitbutton.Click, New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate270)
        RemoveHandler splitbutton.Click, New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate90)
        RemoveHandler splitbutton.Click, New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate90_Anverso)
        RemoveHandler splitbutton.Click, New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate270_Anverso)
        RemoveHandler splitbutton.Click, New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate180_Anverso)
        RemoveHandler splitbutton.Click, New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate90_Reverso)
        RemoveHandler splitbutton.Click, New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate180_Reverso)
        RemoveHandler splitbutton.Click, New RoutedEventHandler(AddressOf RibbonButton_Click_Rotate270_Reverso)
    End Sub

#Region "Manejadores de cambio de acuerdo con los eventos disparados en la clase de colores"

    'Disparador de eventos de acceso a datos para la actualizacion de la ventana.

    Private Shared Sub actualizarListaPerfiles() Handles perfilesColores.perfilGuardado, perfilesColores.perfilEliminado
        'Dispara el evento de la clase
        RaiseEvent ListaPerfilesActualizada()
    End Sub

    'Disparador de eventos de acceso a datos para la actualizacion de la ventana.

    Private Shared Sub cargaPerfil() Handles perfilesColores.perfilCargado
        'Dispara el evento de la clase
        RaiseEvent PerfilColoresCargado()
    End Sub

    'Manejador para el evento actualziarListaPerfiles
    Private Sub actualizarListaCmbPerfiles() Handles Me.ListaPerfilesActualizada
        Try
            ' Replacing ItemsSource rebuilds the list after a profile is saved or deleted.
            ' Re-selecting NombrePerfil keeps the combo on the profile currently loaded.
            Me.CmbPerfiles.ItemsSource = perfilesColores.ObtenerListaPerfiles()
            'Actualiza visualizacion
            Me.CmbPerfiles.SelectedItem = perfilesColores.NombrePerfil

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the window raises NoEjecutarPasaporte. The current worker is disposed and replaced
    ''' by a new BackgroundWorker instance before the folder of unprocessed images is handled by
    ''' ProcesarCarpetaSolo.
    ''' </summary>
    Private Sub NoEjecutarPasaportePR() Handles Me.NoEjecutarPasaporte
        Try
            'Detener la ejecucion del ejecutar pasaportes 
            _backgroundWorker.Dispose()
            _backgroundWorker = New BackgroundWorker
            ' The False argument is passed through to RutaCarpetasImagenesSinProcesar to choose
            ' the path returned.
            ProcesarCarpetaSolo(ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(False))

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Only moves the selection to the loaded profile's name and leaves the item list as it is.
    ''' </summary>
    Private Sub actualizarItemCmbPerfiles() Handles Me.PerfilColoresCargado
        Me.CmbPerfiles.SelectedItem = perfilesColores.NombrePerfil
    End Sub

#End Region

#Region "ACCESO A DATOS"

    Private Sub CmbPerfiles_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            ' A selected entry with an empty name triggers only a warning and nothing is loaded.
            ' SelectedIndex of -1, as when the list is cleared, skips both branches.
            If Me.CmbPerfiles.SelectedIndex >= 0 AndAlso String.IsNullOrEmpty(CmbPerfiles.SelectedItem) Then
                MsgBox(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_CmbPerfiles_SelectionChanged_MsgBoxNoHa),
                       MsgBoxStyle.Exclamation,
                       LocalizeResources.GetString(ResourceKeys.MainCodeBehind_CmbPerfiles_SelectionChanged_MsgBoxPerfil))
            Else
                ' The profile is applied to the current configuration only when CargarPerfil
                ' reports success. A failed load leaves the active settings unchanged.
                If Me.CmbPerfiles.SelectedIndex >= 0 AndAlso perfilesColores.CargarPerfil(Me.CmbPerfiles.SelectedItem, True) Then
                    perfilesColores.CargarAConfiguracionActual()
                End If
            End If
            e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

#Region "Metodos a nuevas implementaciones del controlador actualizacion SVN.12"

    ''' <summary>
    ''' Runs the licence checks under the invariant culture, then installs the culture from
    ''' OpcionesGeneral with its short date forced to dd/MM/yyyy.
    ''' </summary>
    Private Sub ChequeoLicencia()
        LocalizeDictionary.Instance.Culture = CultureInfo.InvariantCulture

        Dim objInfoLic As IntnInformacionLicencia = consultarLicencia.Consultar()

        ' The expiry check runs only when the near-expiry check returns True, that is, when no
        ' warning window was shown. A licence that triggered the warning had PermisoEjecutar set
        ' anyway.
        If ChequeoLicenciaCaduca15Días(objInfoLic) Then
            ChequeoLicenciaEstaCaducada(objInfoLic)
        End If

        ' CreateSpecificCulture returns a writable culture, which is why its DateTimeFormat can be
        ' modified and reassigned here.
        Dim uiCulture = CultureInfo.CreateSpecificCulture(OpcionesGeneral.Default.Culture)

        Dim DateFormat As DateTimeFormatInfo = uiCulture.DateTimeFormat
        DateFormat.ShortDatePattern = "dd/MM/yyyy"
        uiCulture.DateTimeFormat = DateFormat

        LocalizeDictionary.Instance.Culture = uiCulture
    End Sub

    ''' <summary>
    ''' Shows the expiry warning only for a licence that may run and expires within 0 to 14 days.
    ''' For example, an expiry 10 days away gives difdays = 10 and shows the window, while 15 days
    ''' away or a past date shows nothing. It returns False only when the window was actually shown.
    ''' </summary>
    Private Function ChequeoLicenciaCaduca15Días(ByVal infoLic As IntnInformacionLicencia) As Boolean
        Dim difdays As Integer = infoLic.FechaCaducidad.Subtract(Date.Today).Days
        If Not IsNothing(infoLic) AndAlso infoLic.PermisoEjecutar AndAlso difdays < 15 AndAlso difdays >= 0 Then
            ' The expiry date text is the dismissal key. A renewed licence with a new date no
            ' longer matches the stored line, so the warning reappears.
            If Not NoDeseaSerMolestado(infoLic.FechaCaducidad.ToString()) Then
                ' The licence type text is passed to the warning window together with the number
                ' of days left.
                Dim tipoLicencia As String = IIf(infoLic.EsDemo, "Demo", "Final")
                Dim wnd As New VentanaAvisoLicencia(tipoLicencia, difdays)
                wnd.ShowDialog()
                If (wnd.NoVolverAMostrar.IsChecked) Then
                    MarcarNoVolverAMolestar(infoLic.FechaCaducidad.ToString())
                End If
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' A licence without execute permission gets a modal explanation and then an application
    ''' shutdown. Either way the function returns True.
    ''' </summary>
    Private Function ChequeoLicenciaEstaCaducada(ByVal infoLic As IntnInformacionLicencia) As Boolean
        If Not IsNothing(infoLic) AndAlso Not infoLic.PermisoEjecutar Then
            Dim wnd As New VentanaLicenciaNoValida(infoLic.TextoParaIntegrador)
            wnd.ShowDialog()

            ' Shutdown does not end this method at once. It returns, and ChequeoLicencia still
            ' finishes setting the culture.
            Application.Current.Shutdown()
        End If

        Return True
    End Function


    ''' <summary>
    ''' Only the last line of the file counts. The stored text must equal the given string exactly,
    ''' so a missing file, an empty file or any other date returns False.
    ''' </summary>
    Private Function NoDeseaSerMolestado(ByVal fechaIndicativa As String) As Boolean
        Dim filePath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Lorvivex\DigiIdentidad\NoMolestar.DAT"
        If (File.Exists(filePath)) Then
            'Leer linea 
            Dim timestamp As String = File.ReadAllLines(filePath).LastOrDefault()

            If (String.IsNullOrEmpty(timestamp)) Then
                Return False
            Else
                Return (timestamp = fechaIndicativa)
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Appends a line rather than overwriting, which is why NoDeseaSerMolestado reads only the last
    ''' line. StreamWriter creates the file if needed, but the folder must already exist.
    ''' </summary>
    Private Sub MarcarNoVolverAMolestar(ByVal fechaIndicativa As String)
        Dim filePath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Lorvivex\DigiIdentidad\NoMolestar.DAT"
        Dim wr As New StreamWriter(filePath, True)
        wr.WriteLine(fechaIndicativa)
        wr.Close()
    End Sub

    ''' <summary>
    ''' Copies the application's Configuracion folder into the user configuration folder, showing
    ''' the standard copy dialogs. It returns True only if the copy completes.
    ''' </summary>
    Private Function CopiarDirectorioConfiguracionUSuario() As Boolean
        Dim resultado As Boolean = False

        Try
            ' Plain concatenation, so RutaCarpetaAplicacion must return a path that already ends
            ' with a separator.
            Dim OrigenConfiguracionAApp As String = ModOpcionesCarpetas.RutaCarpetaAplicacion() & "Configuracion"

            If Not IO.Directory.Exists(OrigenConfiguracionAApp) Then
                MessageBox.Show(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg1) & Environment.NewLine &
                                LocalizeResources.GetString(ResourceKeys.MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg2) & OrigenConfiguracionAApp &
                                LocalizeResources.GetString(ResourceKeys.MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg3),
                                LocalizeResources.GetString(ResourceKeys.MainCodeBehind_CopiarDirectorioConfiguracionUSuario_MsgBoxDigiIdentidad),
                                MessageBoxButton.OK, MessageBoxImage.Asterisk)
                ' A missing source folder is reported to the user and ends the copy before any
                ' folder is created.
                Return False
            End If

            Dim DestinoEnPerfilUsuario As String = RutaConfiguracionUsuario

            If Not IO.Directory.Exists(DestinoEnPerfilUsuario) Then
                ' The destination is created in advance, so the copy starts from an existing
                ' folder.
                IO.Directory.CreateDirectory(DestinoEnPerfilUsuario)
            End If

            'Copiando el documento de configuracion
            Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(OrigenConfiguracionAApp,
                                                                  DestinoEnPerfilUsuario,
                                                                  FileIO.UIOption.AllDialogs,
                                                                  FileIO.UICancelOption.ThrowException)
            ' With ThrowException, a user cancelling the copy dialog raises an exception. That
            ' lands in the Catch and yields False.
            resultado = True

        Catch ex As Exception
            resultado = False
            MessageBox.Show(ex.Message, LocalizeResources.GetString(ResourceKeys.MainCodeBehind_CopiarDirectorioConfiguracionUSuario_MsgBoxNoSeHan), MessageBoxButton.OK)
        End Try

        Return resultado

    End Function

    ''' <summary>
    ''' Treats a missing Config.xml in the user folder as a first run and tries to restore the
    ''' default configuration. If that fails, the application shuts down.
    ''' </summary>
    Private Sub ComprobarSiExisteConfiguracion()
        Me.Cursor = Cursors.Wait
        If Not File.Exists(RutaConfiguracionUsuario & "\DigiIdentidad\Config.xml") Then
            MessageBox.Show(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBoxNoSeHa),
                LocalizeResources.GetString(ResourceKeys.MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBoxDigiConfig),
                MessageBoxButton.OK, MessageBoxImage.Asterisk)
            'Copiando el documento de configuracion
            If Not CopiarDirectorioConfiguracionUSuario() Then
                'No ha podido copiarse y leido el documento de configuracion.
                'Por lo tanto cerramos la aplicacion.
                Application.Current.Shutdown()
            End If
        End If
        ' Reached even after Shutdown, because Shutdown only queues the close and returns.
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub CerrarSplashScreen()
        ' Close the splash screen.
        Dim delay As TimeSpan = TimeSpan.FromSeconds(0.1)
        ' Closes the splash screen after a 0.1-second delay instead of closing it instantly.
        ModSplashScreen.Splash.Close(delay)
    End Sub

#End Region

    ''' <summary>
    ''' Creates the shared watcher for one folder. Created and Renamed both go to ArchivoCreado,
    ''' which works because RenamedEventArgs derives from FileSystemEventArgs.
    ''' </summary>
    Public Sub CreateWatcher(ByVal path As String)

        Try
            watcher = New FileSystemWatcher
            Dim fw As FileSystemEventHandler = AddressOf ArchivoCreado
            Dim rw As RenamedEventHandler = AddressOf ArchivoCreado
            AddHandler watcher.Created, fw
            AddHandler watcher.Renamed, rw
            watcher.Path = path
            ' Watcher events arrive on thread-pool threads, not the UI thread, which is why
            ' ArchivoCreado marshals its work through the Dispatcher.
            watcher.EnableRaisingEvents = True
            watcher.IncludeSubdirectories = False
            ' The filter limits events to JPG files directly in the watched folder, not in its
            ' subfolders.
            watcher.Filter = "*.JPG"

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The next four properties hold per-batch watcher state. ArchivoCreado sets nombreArchivo,
    ''' directoriowather and directorioAnt on the first file of a batch.
    ''' </summary>
    Private Property listaArchivosNoMovidos() As List(Of FileSystemEventArgs)
        Get
            Return _listaArchivosNoMovidos
        End Get
        Set(ByVal value As List(Of FileSystemEventArgs))
            _listaArchivosNoMovidos = value
        End Set
    End Property

    Private Property nombreArchivo() As String
        Get
            Return _nombreArchivo
        End Get
        Set(ByVal value As String)
            _nombreArchivo = value
        End Set
    End Property

    Private Property directoriowather() As String
        Get
            Return _directoriowather
        End Get

        Set(ByVal value As String)
            _directoriowather = value
        End Set
    End Property

    Private Property directorioAnt() As String
        Get
            Return _directorioAnt
        End Get
        Set(ByVal value As String)
            _directorioAnt = value

        End Set
    End Property


    ''' <summary>
    ''' Called on a watcher thread for each created or renamed JPG. It waits for the background
    ''' worker to go idle, records batch names on the first file, and runs watcher_FileCreated
    ''' synchronously on the UI thread.
    ''' </summary>
    Private Sub ArchivoCreado(ByVal sender As Object, ByVal e As FileSystemEventArgs)
        Try
            Dim Congelar As Integer = 0

            'Siempre que se lance un evento debe estar quieto el sistema.
            While backgroundWorker.IsBusy
                ' Waits in 500 ms steps. Congelar passes 10 after the eleventh step, so the check
                ' after the twelfth sleep exits, about 6 seconds in all. At that point the event
                ' is dropped without processing.
                Thread.Sleep(500)
                If Congelar > 10 Then
                    Exit Sub
                End If
                Congelar += +1
            End While

            If IsNothing(e) Then
                Exit Sub
            End If


            ' A count of zero marks the first file of a batch. Only then is the batch name derived
            ' and the file's existence checked.
            If NumArchEscuchados = 0 Then
                'Cuando no es nulo pude aparecer un archivo eliminado, siendo nulo siempre.
                If Not File.Exists(e.FullPath) Then
                    Exit Sub
                End If

                ' The base name is the text before the first underscore. For example,
                ' "ABC123_2.JPG" gives "ABC123", and a name without an underscore is kept whole.
                Me.nombreArchivo = Path.GetFileNameWithoutExtension(e.FullPath).Split("_")(0)
                ' The target folder sits beside the image, named after the base name plus
                ' TOKEN_IDENTIFICACION_CARPETAS. directorioAnt is therefore the watched folder
                ' itself.
                Me.directoriowather = Path.Combine(Path.GetDirectoryName(e.FullPath), nombreArchivo + TOKEN_IDENTIFICACION_CARPETAS)
                Me.directorioAnt = Path.GetDirectoryName(Me.directoriowather)

                ' Invoke blocks this watcher thread until watcher_FileCreated has finished on the
                ' UI thread at Input priority. Events are therefore handled one at a time per
                ' watcher thread.
                Application.Current.Dispatcher.Invoke(DispatcherPriority.Input, New Action(Of FileSystemEventArgs)(AddressOf watcher_FileCreated), e)

            Else
                ' Later files in a batch skip the existence check and the name derivation, and are
                ' passed straight to the UI-thread handler.
                Application.Current.Dispatcher.Invoke(DispatcherPriority.Input, New Action(Of FileSystemEventArgs)(AddressOf watcher_FileCreated), e)
            End If

        Catch ex As Exception
            MsgBox(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_ArchivoCreado_MsgBoxNoSeHa) + Environment.NewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Chequea si un archivo está siendo utilziado por una aplicación o no
    ''' </summary>
    ''' <param name="archivo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsFileLocked(ByVal archivo As String) As Boolean
        Dim stream As FileStream = Nothing

        Dim res As Boolean = False

        Try
            ' Opening with FileShare.None fails whenever another process has the file open in any
            ' mode.
            stream = File.Open(archivo, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch ex As IOException
            ' FileNotFoundException derives from IOException, so a missing file is also reported
            ' as locked. Other exceptions, such as access denied, propagate to the caller.
            Return True
        Finally
            If (Not (stream Is Nothing)) Then
                stream.Close()
            End If
        End Try

        ' res is never changed, so a successful exclusive open always returns False. The Finally
        ' has already released the file before this line runs.
        Return res
    End Function

End Class
