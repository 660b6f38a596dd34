' Starts a scanner run on Main.backgroundWorkerEscaner. Execute raises the scanning flags and,
' when the receipt feature is active and enabled in its settings, asks for site, notifier and
' dates in a dialog. It then replaces Main.DigiIdentidad, reads how many documents to scan, fills
' Procesar for either a receipt run or an identity-document run, marks Main busy and starts the
' worker. The three flags raised at the start are lowered again at the end of Execute on the paths
' that reach it, so they cover only this synchronous setup.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization
Imports System.Windows
Imports System.Windows.Input

Public Class ProcesarEscanerCommand
    Implements ICommand

    ''' <summary>
    ''' These are Shared; CurrentConfig is loaded only when EstadoAcuseRecibo reports active, and it
    ''' is read later only under the same check.
    ''' </summary>
    Private Shared Property CurrentConfig As AcuseReciboConfigVM
    Private Shared Property AcuseReciboController As ConfiguracionDigiIdentidadAcuseRecibo

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        If IsNothing(parameter) Then
            Return True
        End If

        Dim main As Main = parameter

        ' Disabled while processed documents exist or any scanner, file or folder run is flagged.
        If main.DigiIdentidad.Procesar.DocumentosProcesados.Count > 0 OrElse
                        main.bEstoyProcesandoDesdeEscaner OrElse
                        main.bEstoyProcesandoDesdeArchivo OrElse
                        main.bEstoyProcesandoDesdeCarpeta Then

            Return False
        End If
        Return True

    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        If IsNothing(parameter) Then
            Return
        End If
        Dim main As Main = parameter
        main.bEstoyProcesandoDesdeEscaner = True
        ' VB names ignore case, so Main here is the local variable, not the type.
        Main.EstoyProcesandoManual = False
        main.btnDarDeAltaSinImagen.IsEnabled = False


        If (New EstadoAcuseRecibo).EstaActivado() = True Then
            AcuseReciboController = New ConfiguracionDigiIdentidadAcuseRecibo
            CurrentConfig = AcuseReciboController.Load()

            If (CurrentConfig.AcuseReciboActivado = True) Then
                Dim winSelSede = New WinAcuseFechaNotificador()
                winSelSede.SetSedeInicial(CurrentConfig.Sede)
                ' Cancelling the dialog undoes the flags and UI changes, and Execute leaves before
                ' DigiIdentidad is replaced.
                If (winSelSede.ShowDialog = False) Then
                    main.bEstoyProcesandoDesdeEscaner = False
                    main.EditorDocIdentidad.MostrarBotones(True)
                    main.BtnMostrarOpciones.IsEnabled = True
                    main.Cursor = Cursors.Arrow
                    Main.EstoyProcesandoManual = False
                    main.btnDarDeAltaSinImagen.IsEnabled = True
                    Exit Sub
                Else
                    ' The dialog's choices are copied onto Main.AcuseReciboUltimaInfoSolicitada.
                    main.AcuseReciboUltimaInfoSolicitada.Sede = winSelSede.SedeSeleccionada
                    main.AcuseReciboUltimaInfoSolicitada.Notificador = winSelSede.NotificadorSeleccionado
                    main.AcuseReciboUltimaInfoSolicitada.FechaNotificacion = winSelSede.FechaNotificacionSeleccionada
                    main.AcuseReciboUltimaInfoSolicitada.FechaEscaneo = winSelSede.FechaEscaneoSeleccionada
                End If
            End If
        End If


        Try
            Dim resultado As New Resultado

            main.DigiIdentidad = New ntnIdentidad()


            ' A busy worker is disposed, and Exit Try skips the rest of the setup to the lines
            ' after End Try. The flags are lowered, but DigiIdentidad has already been replaced
            ' with a new one.
            If main.backgroundWorkerEscaner.IsBusy Then
                main.backgroundWorkerEscaner.Dispose()
                Exit Try
            End If

            ' Defaults to 1 when the box is blank; " 5 " parses to 5, while "abc" shows a message,
            ' lowers the flags and leaves. Any Integer that parses, zero or negative included, is
            ' passed on.
            Dim numDocDigitalizar As Integer = 1

            If main.TxtNumDocDigitalizar.Text.Trim <> String.Empty Then
                If Not Integer.TryParse(main.TxtNumDocDigitalizar.Text.Trim, numDocDigitalizar) Then
                    MsgBox("" & LocalizeResources.GetString(ResourceKeys.ProcesarEscanerCommand_Execute_MsgBoxElValor) & "" & main.TxtNumDocDigitalizar.Text & LocalizeResources.GetString(ResourceKeys.ProcesarEscanerCommand_Execute_MsgBoxNoEs) & "")
                    main.bEstoyProcesandoDesdeEscaner = False
                    Main.EstoyProcesandoManual = False
                    main.btnDarDeAltaSinImagen.IsEnabled = True
                    Exit Sub
                End If
            End If
            main.DigiIdentidad.Procesar.EscanerNumeroDocumentosAProcesar = numDocDigitalizar

            main.DigiIdentidad.Procesar.EscanerMostrarVentanaProgreso = OpcionesDigitalizacion.Default.MostrarVentanaProgresoEscaner

            ' EstaActivado is asked again here; CurrentConfig was loaded under the same check
            ' above.
            If (New EstadoAcuseRecibo).EstaActivado() = True Then
                If CurrentConfig.AcuseReciboActivado = True Then
                    ProcesarEscanerAcuseRecibo(main)
                Else
                    ProcesarEscanerDocumentoIdentidad(main)
                End If

            Else
                ProcesarEscanerDocumentoIdentidad(main)
            End If

            ' Resets the shared cursor so navigation starts at the first result.
            main.ContadorIdentidad = 0


            'barra estado
            main.TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.ProcesarEscanerCommand_Execute_TextoBarraEstadoText)

            'cursor ocupado
            main.Cursor = System.Windows.Input.Cursors.Wait

            main.EditorDocIdentidad.MostrarBotones(False)
            main.BtnMostrarOpciones.IsEnabled = False

            ' The worker is attached after the mode-specific setup and before RunWorkerAsync hands
            ' it DigiIdentidad.
            main.DigiIdentidad.Procesar.sBackgroundWorker = main.backgroundWorkerEscaner

            main.bMensajeCompletado = False

            main.progressBar.Visibility = Windows.Visibility.Visible

            'Iniciamos el Backgound hilo secundrio
            main.backgroundWorkerEscaner.RunWorkerAsync(main.DigiIdentidad)

        Catch ex As System.Exception
            ' A failure during setup restores the editor buttons, the options button and the
            ' cursor; the flags follow below.
            MessageBox.Show(ex.Message)
            main.EditorDocIdentidad.MostrarBotones(True)
            main.BtnMostrarOpciones.IsEnabled = True
            main.Cursor = Cursors.Arrow
        End Try
        ' These lines run both after a started worker and after the Catch, so the flags are
        ' cleared as soon as RunWorkerAsync returns, while the scan may still be running.
        main.bEstoyProcesandoDesdeEscaner = False
        Main.EstoyProcesandoManual = False
        main.btnDarDeAltaSinImagen.IsEnabled = True
    End Sub

    ''' <summary>
    ''' Identity-document setup: every setting comes from the user's options or from Main, and the
    ''' image-zone helpers are applied last.
    ''' </summary>
    Private Sub ProcesarEscanerDocumentoIdentidad(main As Main)
        main.DigiIdentidad.Procesar.ObtenerFoto = OpcionesFormatoSalida.Default.ObtenerFoto
        main.DigiIdentidad.Procesar.ObtenerFirma = OpcionesFormatoSalida.Default.ObtenerFirma

        main.DigiIdentidad.Procesar.EscanerOrigenPapel = OpcionesDigitalizacion.Default.OrigenPapel

        'Establecemos los parametros a la clase Digidentificacion
        main.DigiIdentidad.Procesar.EscanerObtenerSoloUnaCara = OpcionesDigitalizacion.Default.DigitalizacionUnaCara

        ' The front-side flag is set only when photo or signature is requested and single-sided
        ' scanning is on.
        If OpcionesFormatoSalida.Default.ObtenerFoto OrElse OpcionesFormatoSalida.Default.ObtenerFirma Then

            'Y solo queremos obtener una cara
            If OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
                main.DigiIdentidad.Procesar.EscanerObtenerSoloUnaCaraAnverso = 1
            End If
        End If

        main.DigiIdentidad.Procesar.EscanerObtenerVariosDocumentos = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentos


        main.DigiIdentidad.Procesar.EscanerObtenerVariosDocumentosCalidad = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentosCalidad

        main.DigiIdentidad.Procesar.EscanerMostrarVentanaConfiguracion = OpcionesDigitalizacion.Default.MostrarVentanConfiguracionEscaner
        main.DigiIdentidad.Procesar.ProcesarTipoDocEspecifico = main.LeerTipoDocEspecifico
        main.DigiIdentidad.Procesar.EscanerRetardoCamaPlana = OpcionesDigitalizacion.Default.RetardoCamaPlana
        main.DigiIdentidad.Procesar.EscanerIntercalarVariosDocumentos = OpcionesDigitalizacion.Default.Intercalar

        Dim asignsararPropiedades As New AsignarPropiedadesProcesar()
        asignsararPropiedades.AsignarPropiedades_ZonaImagenAnverso(main)
        asignsararPropiedades.AsignarPropiedades_ZonaImagenReverso(main)
    End Sub


    ''' <summary>
    ''' Receipt setup: photo, signature and several-document mode off, a single side, the receipt
    ''' zone as document type, and the receipt chosen on Main as AcuseDeReciboID.
    ''' </summary>
    Private Sub ProcesarEscanerAcuseRecibo(main As Main)

        main.DigiIdentidad.Procesar.ObtenerFoto = False
        main.DigiIdentidad.Procesar.ObtenerFirma = False

        main.DigiIdentidad.Procesar.EscanerOrigenPapel = OpcionesDigitalizacion.Default.OrigenPapel

        'Establecemos los parametros a la clase Digidentificacion
        main.DigiIdentidad.Procesar.EscanerObtenerSoloUnaCara = True
        main.DigiIdentidad.Procesar.EscanerObtenerSoloUnaCaraAnverso = False
        main.DigiIdentidad.Procesar.EscanerObtenerVariosDocumentos = False
        main.DigiIdentidad.Procesar.EscanerMostrarVentanaConfiguracion = OpcionesDigitalizacion.Default.MostrarVentanConfiguracionEscaner
        main.DigiIdentidad.Procesar.ProcesarTipoDocEspecifico = ntnTipoDocumento.LECTURA_ZONA_ACUSE_RECIBO
        main.DigiIdentidad.Procesar.EscanerRetardoCamaPlana = OpcionesDigitalizacion.Default.RetardoCamaPlana
        main.DigiIdentidad.Procesar.EscanerColorImagen = EnumColorImagen.Monocromo 'Siempre monocromo para acuse de recibo
        main.DigiIdentidad.Procesar.LeerAcuseDeRecibo = True
        ' If Main has no selected receipt, reading Id throws and Execute's Catch reports it.
        main.DigiIdentidad.Procesar.AcuseDeReciboID = main.AcuseReciboSeleccionado.Id


    End Sub

    ''' <summary>
    ''' Forwards subscriptions to CommandManager.RequerySuggested, as the other commands do.
    ''' </summary>
    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(ByVal value As EventHandler)
            AddHandler CommandManager.RequerySuggested, value
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            RemoveHandler CommandManager.RequerySuggested, value
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event
End Class
