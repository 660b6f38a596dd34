' Handles the main window's document lifecycle and ribbon menu actions: opening an identity
' document from XML, detecting unsaved edits, closing the document, switching into and out of the
' options panel, choosing which card faces are shown, and accepting the document being edited.
' AbrirDesdeXML and the accept handler both go through CerrarDocumento or DescargarDocumento,
' which clear the editor, the DNI viewer and the image info panel together. DocumentoModificado is
' used only by CerrarDocumento, to decide whether to offer a save. MostrarOpciones and
' CierreVentanaOpciones must be called as a pair, because they share _optpanel, _mainpanel and
' FlagEstadoPrevioBotones. Accepting a document saves it and then either moves on to the next
' batch entry or resets the window for new input.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Microsoft.Windows.Controls.Ribbon
Imports Microsoft.VisualBasic
Imports System
Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Repositorio
Imports Lorvivex.DigiIdentidad.Localization
Imports System.Windows.Threading
Imports System.Windows.Automation.Peers
Imports System.Windows.Automation.Provider
Imports System.Collections.Generic
Imports System.Windows.Interop
Imports System.Linq
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Xml.XPath
Imports System.Windows.Markup
Imports System.Windows.Annotations
Imports Forms = System.Windows.Forms
Imports System.Drawing.Printing
Imports Lorvivex.DigiIdentidad.OMR.Acuses


Partial Public Class Main
    Inherits System.Windows.Controls.Ribbon.RibbonWindow

#Region "Métodos de IO"


    ''' <summary>
    ''' Loads the XML at sruta into the editor and the viewer. The editor's buttons are hidden, and
    ''' the viewer gets Nothing for both extra arguments. DocActual and DocumentoAbierto change to
    ''' the loaded document only after every step inside the Try succeeds.
    ''' </summary>
    Friend Sub AbrirDesdeXML(ByVal sruta As String)

        Dim comprobar As New ntnDocumentoIdentidad


        If System.IO.File.Exists(sruta) Then

            Try

                ' DocActual is replaced with an empty document before anything else runs. If
                ' loading then fails, it stays empty rather than pointing at the previous
                ' document.
                DocActual = New ntnDocumentoIdentidad

                ' Runs before the editor is overwritten, so the document that was open can still
                ' be compared with its saved XML and offered for saving.
                CerrarDocumento()
                comprobar.DeserializarDesdeXML(sruta)
                EditorDocIdentidad.CargarDocumento(comprobar)
                EditorDocIdentidad.MostrarBotones(False)
                VisorDNI.CargarDocumento(comprobar, Nothing, Nothing)


            Catch ex As Exception

                ' Any failure while closing, deserializing or loading is reported here, and the
                ' method returns without marking a document as open.
                MessageBox.Show(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_AbrirDesdeXML_MsgBoxNoSeHa), LocalizeResources.GetString(ResourceKeys.MainCodeBehind_AbrirDesdeXML_MsgBoxErrorAlCargar))
                Exit Sub

            End Try

            ' The open flag, the cleared search box and the status text are set only on success,
            ' after the Try block.
            DocumentoAbierto = 1
            Me.TxtBuscar.Text = ""
            TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_AbrirDesdeXML_TextoBarraEstadoText)
            DocActual = comprobar

        Else

            MsgBox(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_AbrirDesdeXML_MsgBoxDocumentoNo), MsgBoxStyle.Information, LocalizeResources.GetString(ResourceKeys.MainCodeBehind_AbrirDesdeXML_MsgBoxDocumentoNo))

        End If

    End Sub


    ''' <summary>
    ''' Returns True at the first field that differs between the saved copy and the edited copy, and
    ''' False when none differ. The type is compared first, so when the later type-gated checks run,
    ''' both documents already share the same TipoDeDocumento. Each gated check applies only when
    ''' MostrarTodosLosCampos is set or the current type is not in its exclusion list. For example,
    ''' with MostrarTodosLosCampos off and type Otros, only the type, number, the three name fields,
    ''' Sexo, CodigoPais, Nacion and Observaciones are compared.
    ''' </summary>
    Private Function DocumentoModificado(ByVal documentoOriginal As ntnDocumentoIdentidad, ByVal documentoActual As ntnDocumentoIdentidad) As Boolean

        ' The default result is False, so reaching the end without an early Return means no change
        ' was found.
        DocumentoModificado = False

        'En caso de modificar tipo de documento
        If documentoActual.TipoDeDocumento <> documentoOriginal.TipoDeDocumento Then
            Return True
        End If

        'En caso de modificar numero de documento
        If documentoActual.NumeroDocumento <> documentoOriginal.NumeroDocumento Then
            Return True
        End If

        'En caso de modificar nombre
        If documentoActual.NombrePropio <> documentoOriginal.NombrePropio Then
            Return True
        End If

        'En caso de modificar primer apellido
        If documentoActual.NombreApellidoPrimero <> documentoOriginal.NombreApellidoPrimero Then
            Return True
        End If

        'En caso de modificar segundo apellido 
        If documentoActual.NombreApellidoSegundo <> documentoOriginal.NombreApellidoSegundo Then
            Return True
        End If

        'En caso de modificar fecha de expedicion en un documento con fecha de expedicion
        If OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.InternationalPassport AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.LibroFamilia AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.PasspedConductor AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.Otros Then
            If documentoActual.FechaExpedicion <> documentoOriginal.FechaExpedicion Then
                Return True
            End If
        End If

        'En caso de modificar fecha de caducidad en caso de ser otro tipo de documento
        If OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.Otros Then
            If documentoActual.FechaCaducidad <> documentoOriginal.FechaCaducidad Then
                Return True
            End If
        End If

        'En caso de modificar el lugar de nacimiento en caso de tener este dato
        If OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.InternationalPassport AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.LibroFamilia AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.PasspedConductor AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.TarjetaResidencia AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.Otros Then
            If documentoActual.LugarNacimiento <> documentoOriginal.LugarNacimiento Then
                Return True
            End If
        End If

        'En caso de modificar el campo provincia de nacimiento en caso de tener el campo
        If OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.InternationalPassport AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.LibroFamilia AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.PasspedConductor AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.Otros Then
            If documentoActual.ProvinciaNacimiento <> documentoOriginal.ProvinciaNacimiento Then
                Return True
            End If
        End If

        'En caso de modificar fecha de nacimiento
        If OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.Otros Then
            If documentoActual.FechaNacimiento <> documentoOriginal.FechaNacimiento Then
                Return True
            End If
        End If

        'En caso de modificar el sexo
        If OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.TarjetaResidencia Then
            If documentoActual.Sexo <> documentoOriginal.Sexo Then
                Return True
            End If
        End If

        'En caso de modificar el nombre de los padres
        If (OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.InternationalPassport AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.LibroFamilia AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.PasspedConductor AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.TarjetaResidencia AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.CitizenCard AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.Otros) Then
            If documentoActual.NombrePadres <> documentoOriginal.NombrePadres Then
                Return True
            End If
        End If

        'En caso de modificar domicilio
        If (OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.PasspedConductor AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.TarjetaResidencia AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.Otros) Then
            If documentoActual.Domicilio <> documentoOriginal.Domicilio Then
                Return True
            End If
        End If

        'En caso de modificar la localidad
        If (OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.PasspedConductor AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.TarjetaResidencia AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.Otros) Then
            If documentoActual.Localidad <> documentoOriginal.Localidad Then
                Return True
            End If
        End If

        'En caso de modificar la provincia
        If (OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.PasspedConductor AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.TarjetaResidencia AndAlso documentoActual.TipoDeDocumento <> ntnTipoDocumento.Otros) Then
            If documentoActual.Provincia <> documentoOriginal.Provincia Then
                Return True
            End If
        End If

        'En caso de modificar el codigo del pais
        If OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.TarjetaResidencia Then
            If documentoActual.CodigoPais <> documentoOriginal.CodigoPais Then
                Return True
            End If
        End If

        'En caso de modificar la nacion
        If OpcionesGeneral.Default.MostrarTodosLosCampos OrElse documentoActual.TipoDeDocumento <> ntnTipoDocumento.TarjetaResidencia Then
            If documentoActual.Nacion <> documentoOriginal.Nacion Then
                Return True
            End If
        End If

        'En caso de modificar las observaciones
        If documentoActual.Observaciones <> documentoOriginal.Observaciones Then
            Return True
        End If

    End Function

    ''' <summary>
    ''' Offers to save the editor's document when its saved XML exists and differs from it, then
    ''' always unloads the editor, the viewer and the image info panel. When the document has no
    ''' number, or no file exists for that number, the document closes without a prompt.
    ''' </summary>
    Friend Sub CerrarDocumento()

        Dim sRutaCarpetaDatos As String = ModOpcionesCarpetas.RutaCarpetasDatos()
        Dim sNumeroDocumento As String = String.Empty
        Dim oDocumentosSi As ntnDocumentoIdentidad = EditorDocIdentidad.ObtenerDocumento()

        If oDocumentosSi IsNot Nothing Then
            sNumeroDocumento = EditorDocIdentidad.ObtenerDocumento().NumeroDocumento
        End If

        If Not String.IsNullOrEmpty(sNumeroDocumento) Then

            ' Builds the file path from the trimmed document number inside the data folder. For
            ' example, the number " ABC123 " becomes ...\ABC123.xml, which is the name the
            ' comparison and the save both use.
            sRutaCarpetaDatos = sRutaCarpetaDatos & "\" & sNumeroDocumento.Trim & ".xml"

            If File.Exists(sRutaCarpetaDatos) Then

                Dim oDocCompareIdent As New ntnDocumentoIdentidad
                oDocCompareIdent.DeserializarDesdeXML(sRutaCarpetaDatos)

                If DocumentoModificado(oDocCompareIdent, oDocumentosSi) = True Then
                    If MsgBox(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_CerrarDocumento_MsgBoxLosCambios) & vbCr & LocalizeResources.GetString(ResourceKeys.MainCodeBehind_CerrarDocumento_MsgBoxDeseaGuardar), MsgBoxStyle.YesNo, LocalizeResources.GetString(ResourceKeys.MainCodeBehind_CerrarDocumento_MsgBoxGuardar)) = MsgBoxResult.Yes Then
                        ' Overwrites the saved XML only when the user answers Yes. Answering No
                        ' discards the edits, because the unload below runs either way.
                        oDocumentosSi.SerializaraXML(sRutaCarpetaDatos)
                    End If
                End If

            End If

        End If

        ' These resets run on every path, including when there was nothing to compare.
        DocumentoAbierto = 0
        EditorDocIdentidad.DescargarDocumento()
        VisorDNI.DescargarDocumento(ZonaAreaAnverso, ZonaAreaReverso)
        PanelImagenInfo.LimpiarInformacionImagen()
        TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_CerrarDocumento_TextoBarraEstado)

    End Sub

#End Region

    ''' <summary>
    ''' Closes the window without saving window options, unlike Salir_Click.
    ''' </summary>
    Private Sub Cerrar_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)

        Me.Close()

    End Sub

    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Window settings are saved only when the option to keep the last values is enabled.
        If OpcionesVentana.Default.GuardarUltimosValores Then

            OpcionesVentana.Default.Save()
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Each warning in the panel is switched on or off according to whether its keyword appears in
    ''' EstadosAMostrar. Any warning whose keyword is absent is turned off.
    ''' </summary>
    Private Sub EstablecerAvisos(sender As System.Object, e As AvisosRoutedEventArgs)
        Me.PanelAvisos.CambiarEstadoAvisoPermanente(e.EstadosAMostrar.Contains("PERMANENTE"))
        Me.PanelAvisos.CambiarEstadoAvisoCaducado(e.EstadosAMostrar.Contains("CADUCADO"))
        Me.PanelAvisos.CambiarEstadoAvisoMenor(e.EstadosAMostrar.Contains("MENOR"))
        Me.PanelAvisos.CambiarEstadoAvisoRotado180(e.EstadosAMostrar.Contains("ROTADO180"))
        Me.PanelAvisos.CambiarEstadoAvisoCarasAlternadas(e.EstadosAMostrar.Contains("ALTERNADAS"))
        ' Marking the routed event handled stops it from reaching handlers further up the tree
        ' that do not ask for handled events.
        e.Handled = True
    End Sub

    Private Sub ActualizaImagenInfo(sender As System.Object, e As ImagenInfoRoutedEventArgs)

        Me.PanelImagenInfo.ActualizarInformacionImagen(e.InformacionImagenes)

    End Sub

    Private Sub MostrarManual(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' Only the exact value "ES" opens the Spanish manual; every other locale gets the English
        ' one.
        If Core.Configuracion.Configuracion.GetLocalizacion() = "ES" Then
            System.Diagnostics.Process.Start(RutaManualUsuario)
        Else
            System.Diagnostics.Process.Start(RutaManualUsuarioIngles)
        End If
    End Sub


    ''' <summary>
    ''' Options panel created the first time the options are opened, then reused, so its WannaClose
    ''' handler is attached only once.
    ''' </summary>
    Private Property _optpanel() As ntnOpcionesMain
    ''' <summary>
    ''' Content that the options panel replaces, captured on first use and put back by
    ''' CierreVentanaOpciones.
    ''' </summary>
    Private Property _mainpanel() As Object
    ''' <summary>
    ''' Swaps the main content for the options panel and locks the ribbon until
    ''' CierreVentanaOpciones runs. The window size is stored first, and the editor's button
    ''' visibility is remembered so it can be restored later.
    ''' </summary>
    Private Sub MostrarOpciones(sender As System.Object, e As System.Windows.RoutedEventArgs)

        AnchoVentanaMain = MyBase.ActualWidth
        AltoVentanaMain = MyBase.ActualHeight

        ' The colour profile combo is refreshed only when the colours control is already
        ' initialised. A failure here is shown to the user and does not stop the options from
        ' opening.
        If ntnOpcionesColores.inicializado Then

            Try
                FactoriaUserControls.GetntnOpcionesColores().cmbPerfilesColores.ItemsSource = perfilesColores.ObtenerListaPerfiles()
                FactoriaUserControls.GetntnOpcionesColores().cmbPerfilesColores.SelectedItem = perfilesColores.NombrePerfil
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If

        If IsNothing(_optpanel) Then
            _optpanel = New ntnOpcionesMain()
            AddHandler _optpanel.WannaClose, AddressOf CierreVentanaOpciones
        End If
        If IsNothing(_mainpanel) Then
            ' Captured only once, so the first call must happen while MainContentControl still
            ' shows the main view.
            _mainpanel = MainContentControl.Content
        End If

        FlagEstadoPrevioBotones = EditorDocIdentidad.MostrandoBotones

        If FlagEstadoPrevioBotones Then
            EditorDocIdentidad.MostrarBotones(False)
        End If

        Me.Ribbon1.IsEnabled = False

        ' A minimized ribbon is also hidden, and CierreVentanaOpciones makes it visible again on
        ' return.
        If Me.Ribbon1.IsMinimized Then
            Me.Ribbon1.Visibility = System.Windows.Visibility.Hidden
        End If

        MainContentControl.Content = _optpanel

    End Sub


    ''' <summary>
    ''' Reverses MostrarOpciones by restoring the main content and the editor buttons. It then
    ''' reapplies any settings the user may have changed, namely the licensed document types, the
    ''' receipt acknowledgement state and the localized gender combo text.
    ''' </summary>
    Private Sub CierreVentanaOpciones()
        Me.Focus()
        MainContentControl.Content = _mainpanel
        EditorDocIdentidad.MostrarBotones(FlagEstadoPrevioBotones)
        Me.establecerTiposDocAdicionalesSegunLicencia()
        If Me.Ribbon1.Visibility = System.Windows.Visibility.Hidden Then
            Me.Ribbon1.Visibility = System.Windows.Visibility.Visible
        End If
        Me.Ribbon1.IsEnabled = True
        ' ClearValue removes any locally set IsEnabled, so these boxes go back to their default or
        ' inherited enabled state instead of a value forced earlier.
        TxtBuscarQuickAccestoolBar.ClearValue(UIElement.IsEnabledProperty)
        TxtNumDocDigitalizar.ClearValue(UIElement.IsEnabledProperty)
        Me.TxtBuscar.ClearValue(UIElement.IsEnabledProperty)

        'Actualizar estado acuse recibo
        Me.EstablecerEstadoInicialAcusesRecibo()

        ' Actualizar los textos de los combos
        EditorDocIdentidad.LocalizeGenreCombox()
        Me.Activate()

        Mouse.OverrideCursor = Cursors.Arrow

    End Sub

    ''' <summary>
    ''' Shows or hides the cheque and barcode document-type buttons according to permissions, and
    ''' adds or removes the matching entries in the editor. In receipt acknowledgement mode, the
    ''' split button field is replaced with a new instance and the permission checks are skipped.
    ''' </summary>
    Private Sub establecerTiposDocAdicionalesSegunLicencia()
        If ModoAcuseRecibo() Then
            BtnObtenerTipoDOCSplit = New RibbonSplitButton()
            Return
        End If

        If Not DigiIdentidad.Configuracion.ComprobarPermisoLecturaCMC7() Then
            btnTipoDoc_Cheque.Visibility = System.Windows.Visibility.Collapsed
            EditorDocIdentidad.removeCheckEnumerable()
        Else
            btnTipoDoc_Cheque.Visibility = System.Windows.Visibility.Visible
            EditorDocIdentidad.AddCheckEnumerable()
        End If

        If Not DigiIdentidad.Configuracion.ComprobarPermisoLecturaCodigosBarras() Then
            BtnObtenerTipoDOCSplit_CodBarras.Visibility = System.Windows.Visibility.Collapsed
            EditorDocIdentidad.removeCodeBarEnumerable()
        Else
            BtnObtenerTipoDOCSplit_CodBarras.Visibility = System.Windows.Visibility.Visible
            EditorDocIdentidad.AddCodeBarEnumerable()
        End If
    End Sub

    Private Function ModoAcuseRecibo() As Boolean

        ' The acknowledgement configuration is loaded fresh on each call, so a change saved from
        ' the options panel is picked up the next time this runs.
        Dim configAR As New ConfiguracionDigiIdentidadAcuseRecibo

        Return configAR.Load.AcuseReciboActivado

    End Function

    Private Sub AcercaDe(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim vent As New WpfAboutBoxDigiIdentidad(Me)
        ' ShowDialog blocks until the dialog is dismissed, and Close is called afterwards.
        vent.ShowDialog()
        vent.Close()
    End Sub

    Public Sub ModificarWindowStartupLocation(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        ' sender is late-bound, and the cast throws if the selected item is not a
        ' WindowStartupLocation. The new value affects only the next time the window is first
        ' shown.
        Me.WindowStartupLocation = CType(sender.SelectedItem, System.Windows.WindowStartupLocation)
    End Sub


    Private Sub VerAnverso(sender As System.Object, e As System.Windows.RoutedEventArgs)

        VisorDNI.MostrarSoloVisor1()
        BtnVerAnverso.IsChecked = True
        ' The chosen face is saved straight away so it carries over to the next session. Showing
        ' only the front also turns off the photo-and-signature view.
        OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloAnverso
        OpcionesGeneral.Default.Save()
        VisorDNI.VerFotoYFirma = False
    End Sub
    Private Sub VerReverso(sender As System.Object, e As System.Windows.RoutedEventArgs)

        VisorDNI.MostrarSoloVisor2()
        BtnVerReverso.IsChecked = True
        OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloReverso
        OpcionesGeneral.Default.Save()
    End Sub
    Private Sub VerDosCaras(sender As System.Object, e As System.Windows.RoutedEventArgs)
        VisorDNI.MostrarAmbosVisores()
        BtnVerDosCaras.IsChecked = True
        OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.AmbasCaras
        OpcionesGeneral.Default.Save()
    End Sub

    Private Sub VerFotoYFirma(sender As System.Object, e As System.Windows.RoutedEventArgs)

        ' When the photo-and-signature flag is already set, both faces are brought back first. The
        ' flag is then passed to MostrarFotos as it stands.
        If VisorDNI.VerFotoYFirma Then
            VerDosCaras(sender, e)
        End If

        VisorDNI.MostrarFotos(VisorDNI.VerFotoYFirma, True)

    End Sub


    Friend Shared Sub RecargarDiccionarios()
        Diccionarios.VolverACargarDiccionarios()
    End Sub

    Private Sub EditarDiccionarios(sender As System.Object, e As System.Windows.RoutedEventArgs)

        Dim idioma As String = WPFLocalizeExtension.Engine.LocalizeDictionary.CurrentCulture.ToString()
        ' Passes the current culture name to the dictionary editor and blocks the UI thread until
        ' that process exits. The reload afterwards makes the edits take effect without a restart.
        Process.Start(RutaDiccionario, idioma).WaitForExit()
        RecargarDiccionarios()

    End Sub

    ''' <summary>
    ''' Either cancels a manual entry or validates and saves the edited document. After saving, it
    ''' queues the document for the DNI viewer and SVED validation when those are active, then
    ''' advances the batch in DocumentosProcesados or resets the window once the batch is empty. Any
    ''' exception is shown as a message and not rethrown.
    ''' </summary>
    Private Sub EditorDocIdentidad_Aceptar(sender As System.Object, e As System.Windows.RoutedEventArgs)


        Try

            Dim docIdentidad As ntnDocumentoIdentidad = EditorDocIdentidad.ObtenerDocumento()

            ' In manual entry mode, nothing is saved; the acquisition buttons are re-enabled and
            ' the editor is emptied.
            If EstoyProcesandoManual Then

                EstoyProcesandoManual = False
                Me.btnDarDeAltaSinImagen.IsEnabled = True
                Me.btnObtenerDesdeArchivo.IsEnabled = True
                Me.btnObtenerDesdeCarpeta.IsEnabled = True
                Me.btnObtenerDesdeEscaner.IsEnabled = True
                EditorDocIdentidad.DescargarDocumento()

            Else


                ' With AcuseReciboActivado, an accept is rejected while Casillas.Resultado is
                ' No_definida or the number, Sede, Notificador or FechaResultado is empty.
                If CurrentConfig.AcuseReciboActivado Then
                    If docIdentidad.ResultadoAcuseRecibo.Casillas.Resultado = CasillaTypeEnum.No_definida OrElse
                        String.IsNullOrEmpty(docIdentidad.NumeroDocumento) OrElse
                       String.IsNullOrEmpty(docIdentidad.ResultadoAcuseRecibo.Sede) OrElse
                       String.IsNullOrEmpty(docIdentidad.ResultadoAcuseRecibo.Notificador) OrElse
                       IsNothing(docIdentidad.ResultadoAcuseRecibo.FechaResultado) Then
                        MessageBox.Show(LocalizeResources.GetString(ResourceKeys.AcuseReciboValidacion))
                        Return
                    End If


                End If

                ' The Bis copies of the name fields are overwritten with the values in the editor
                ' before saving.
                docIdentidad.NombreApellidoPrimeroBis = docIdentidad.NombreApellidoPrimero
                docIdentidad.NombreApellidoSegundoBis = docIdentidad.NombreApellidoSegundo
                docIdentidad.NombrePropioBis = docIdentidad.NombrePropio

                If String.IsNullOrEmpty(docIdentidad.NumeroDocumento) Then

                    MessageBox.Show(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxNoSePuede), LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxRelleneEl), MessageBoxButton.OK, MessageBoxImage.Information)
                    Exit Sub

                End If

                Dim strError As String = String.Empty

                Dim facPID As New ObmezaDocumentoIdentidadExternalProcessingFactory()

                ' A failed save keeps the document in the editor and shows the error text returned
                ' in strError, and none of the batch state below is touched.
                If Not facPID.GetObmezaDocumentoIdentidadExternalProcessing().GuardarDocumento(docIdentidad, strError) Then

                    MessageBox.Show(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxSeHa) + System.Environment.NewLine +
                                    LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxLaDescripcion) + System.Environment.NewLine +
                                    strError)

                    Exit Sub

                End If

                If New EstadoEscanIdentidad().EstaActivado() AndAlso OpcionesGeneral.Default.AbrirVisorDNI Then

                    If AbrirDNIHelper Is Nothing Then
                        AbrirDNIHelper = New AbrirVisorDNIHelper()
                    End If

                    ' Only DNI, Otros, Pasaporte and ArgentinianDNI numbers are added to the
                    ' viewer list, and that list is opened only once the batch runs out.
                    If docIdentidad.TipoDeDocumento = ntnTipoDocumento.DNI OrElse docIdentidad.TipoDeDocumento = ntnTipoDocumento.Otros OrElse
                                                    docIdentidad.TipoDeDocumento = ntnTipoDocumento.Pasaporte OrElse docIdentidad.TipoDeDocumento = ntnTipoDocumento.ArgentinianDNI Then
                        AbrirDNIHelper.AnnadirDNI(docIdentidad.NumeroDocumento)
                    End If
                End If

                If OpcionesSVED.Default.Activado Then
                    If VerficiarSved Is Nothing Then
                        VerficiarSved = New ValidarFoxIdHelper()
                    End If
                    VerficiarSved.AnnadirDNI(docIdentidad)
                End If


                ' An empty DocumentosProcesados means this was a single document, so the window is
                ' reset for the next input.
                If (DigiIdentidad.Procesar.DocumentosProcesados.Count = 0) Then

                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Aceptar_TextoBarraEstado)
                    ContadorIdentidad = 0
                    EditorDocIdentidad.DescargarDocumento()
                    DigiIdentidad = New ntnIdentidad
                    VisorDNI.DescargarDocumento(ZonaAreaAnverso, ZonaAreaReverso)
                    PanelImagenInfo.LimpiarInformacionImagen()
                    bEstoyProcesandoDesdeEscaner = False

                    ' When watched files are pending, the next queued directory is processed and
                    ' removed from the queue. For example, with 2 directories queued, the first is
                    ' processed and NumArchEscuchados becomes 1; with an empty queue, an empty
                    ' path is processed and the counter goes to 0.
                    If NumArchEscuchados > 0 Then

                        If directoriosAProcesar.Count > 0 Then
                            ProcesarCarpetaSolo(directoriosAProcesar.Item(0))
                            directoriosAProcesar.RemoveAt(0)
                            NumArchEscuchados = directoriosAProcesar.Count
                        Else
                            ProcesarCarpetaSolo("")
                            NumArchEscuchados = 0
                        End If

                    Else
                        bEstoyProcesandoDesdeCarpeta = False
                    End If

                    ' The accumulated DNI list and SVED list are flushed once, and the helpers are
                    ' set to Nothing so the next batch starts new lists.
                    If New EstadoEscanIdentidad().EstaActivado() AndAlso OpcionesGeneral.Default.AbrirVisorDNI AndAlso AbrirDNIHelper IsNot Nothing Then
                        AbrirDNIHelper.AbriVisorconDNI()
                        AbrirDNIHelper = Nothing
                    End If

                    If OpcionesSVED.Default.Activado AndAlso VerficiarSved IsNot Nothing Then
                        VerficiarSved.ProcesarLista()
                        VerficiarSved = Nothing
                    End If

                Else


                    ' Removes the accepted entry at ContadorIdentidad and steps the index back by
                    ' one. For example, with 3 entries and ContadorIdentidad 2, entry 2 is
                    ' removed, 2 remain and the counter becomes 1 before DocumentoSiguienteCommand
                    ' runs.
                    DigiIdentidad.Procesar.DocumentosProcesados.Remove(DigiIdentidad.Procesar.DocumentosProcesados.Item(ContadorIdentidad))

                    ContadorIdentidad = ContadorIdentidad - 1

                    If (DigiIdentidad.Procesar.DocumentosProcesados.Count = 0) Then

                        TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Aceptar_TextoBarraEstado2)
                        ContadorIdentidad = 0
                        EditorDocIdentidad.DescargarDocumento()
                        DigiIdentidad = New ntnIdentidad
                        VisorDNI.DescargarDocumento(ZonaAreaAnverso, ZonaAreaReverso)
                        PanelImagenInfo.LimpiarInformacionImagen()

                        bEstoyProcesandoDesdeEscaner = False
                        If NumArchEscuchados > 0 Then

                            If directoriosAProcesar.Count > 0 Then
                                ProcesarCarpetaSolo(directoriosAProcesar.Item(0))
                                directoriosAProcesar.RemoveAt(0)
                                NumArchEscuchados = directoriosAProcesar.Count
                            Else
                                ProcesarCarpetaSolo("")
                                NumArchEscuchados = 0
                            End If

                        Else
                            ' Unlike the single-document branch, the DNI and SVED lists are
                            ' flushed here only when no watched files remain.
                            bEstoyProcesandoDesdeCarpeta = False
                            If New EstadoEscanIdentidad().EstaActivado() AndAlso OpcionesGeneral.Default.AbrirVisorDNI AndAlso AbrirDNIHelper IsNot Nothing Then
                                AbrirDNIHelper.AbriVisorconDNI()
                                AbrirDNIHelper = Nothing
                            End If

                            If OpcionesSVED.Default.Activado AndAlso VerficiarSved IsNot Nothing Then
                                VerficiarSved.ProcesarLista()
                                VerficiarSved = Nothing
                            End If
                        End If

                    Else
                        ' Entries remain, so the next document is loaded through
                        ' DocumentoSiguienteCommand with the counter already adjusted.
                        DocumentoSiguienteCommand.Execute(Me)
                    End If
                End If
            End If

        Catch ex As Exception

            ' Any exception from validating, saving or advancing is shown as its bare message, and
            ' the window is left in whatever state it had reached.
            MessageBox.Show(ex.Message)

        End Try

    End Sub

End Class
