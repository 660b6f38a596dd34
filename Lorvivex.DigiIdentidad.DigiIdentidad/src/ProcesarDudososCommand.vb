' Runs processing over the Dudosos subfolder of the configured unprocessed-images folder on
' Main.backgroundWorker. Execute reloads the acknowledgement-of-receipt settings and marks Main
' busy, then hands off to one of two setups: a receipt run with fixed single-sided, receipt-zone
' settings, or an identity-document run driven by the user's options. Both setups close any open
' document, replace Main.DigiIdentidad with a new ntnIdentidad, fill its Procesar settings and
' start the worker with it. On success the busy state is left set, and only their Catch blocks
' restore it.
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.IO
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization

Public Class ProcesarDudososCommand
    Implements ICommand

    Sub New()

    End Sub

    ''' <summary>
    ''' These are Shared, so the loaded settings and the single controller created at type
    ''' initialisation are common to every instance of the command.
    ''' </summary>
    Private Shared Property CurrentConfig As AcuseReciboConfigVM
    Private Shared Property AcuseReciboController As New ConfiguracionDigiIdentidadAcuseRecibo

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        ' Settings are reloaded on each call, even before the parameter is checked, so edits to
        ' the receipt configuration apply to the next run.
        CurrentConfig = AcuseReciboController.Load()

        If Not IsNothing(parameter) Then
            Dim main As Main = parameter

            Dim DocDudosos As String = obtenerCarpetaDeDudosos(main)

            ' An empty path means no base folder came back, and the command leaves before touching
            ' any UI state.
            If String.IsNullOrEmpty(DocDudosos) Then
                Exit Sub
            End If

            main.EditorDocIdentidad.MostrarBotones(False)

            main.Cursor = Cursors.Wait
            main.BtnMostrarOpciones.IsEnabled = False
            ' EstoyProcesandoDudosos is raised here and cleared only by the Catch blocks of the
            ' two setups.
            main.EstoyProcesandoDudosos = True
            If CurrentConfig.AcuseReciboActivado = True Then
                ProcesarDudososAcuseRecibo(DocDudosos, main)
            Else
                ProcesarDudosos(DocDudosos, main)
            End If
        End If

    End Sub

    ''' <summary>
    ''' CanExecute also toggles buttons. With processed documents present, it disables the
    ''' document-type split button, enables the rotate split button and reports disabled. With none,
    ''' it re-enables the document-type button. These toggles repeat on every WPF requery.
    ''' </summary>
    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        If IsNothing(parameter) Then
            Return True
        Else
            Dim main As Main = parameter
            If main.DigiIdentidad.Procesar.DocumentosProcesados.Count > 0 Then
                main.BtnObtenerTipoDOCSplit.IsEnabled = False
                main.BtnRotateAmbasCarasSplit.IsEnabled = True
                Return False
            End If
            main.BtnObtenerTipoDOCSplit.IsEnabled = True
            Return True
        End If

    End Function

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

    ''' <summary>
    ''' Builds the subfolder path with Path.Combine, so a base of "D:\scan" gives "D:\scan\Dudosos";
    ''' an empty base yields an empty string, which Execute treats as nothing to do.
    ''' </summary>
    Private Function obtenerCarpetaDeDudosos(main As Main) As String
        Dim docDudosos As String = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(True)
        Dim subCarpetaDudosos As String = "Dudosos"

        If String.IsNullOrEmpty(docDudosos) Then
            Return String.Empty
        End If

        Return Path.Combine(docDudosos, subCarpetaDudosos)
    End Function

    Private Sub ProcesarDudososAcuseRecibo(ByVal rutaDudosos As String, main As Main)
        Try

            main.bEstoyProcesandoDesdeEscaner = False

            'si hay documento abierto lo cerramos
            If main.DocumentoAbierto = 1 Then
                ' The open document is closed before DigiIdentidad is replaced below.
                main.CerrarDocumento()
            End If


            main.btnCancelarProcesando.Visibility = Windows.Visibility.Visible
            main.progressBar.Visibility = Windows.Visibility.Visible

            'barra estado
            main.TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_ProcesarCarpetaSolo_TextoBarraEstado)

            'reseteamos la identidad
            main.DigiIdentidad = New ntnIdentidad()

            ' The With target is the Procesar of the ntnIdentidad created just above, so each run
            ' starts from a fresh object.
            With main.DigiIdentidad.Procesar
                .ProcesarRutaCarpetaOriginales = rutaDudosos


                'meter parametros necesarios
                .ObtenerFoto = False
                .ObtenerFirma = False

                .EscanerOrigenPapel = OpcionesDigitalizacion.Default.OrigenPapel

                ' A receipt run always reads one side, the front one (1), with photo, signature
                ' and several-document mode off, whatever the user's options say.
                .EscanerObtenerSoloUnaCara = True
                .EscanerObtenerSoloUnaCaraAnverso = 1

                .EscanerObtenerVariosDocumentos = False
                .EscanerMostrarVentanaConfiguracion = OpcionesDigitalizacion.Default.MostrarVentanConfiguracionEscaner
                .ProcesarTipoDocEspecifico = ntnTipoDocumento.LECTURA_ZONA_ACUSE_RECIBO
                .EscanerRetardoCamaPlana = OpcionesDigitalizacion.Default.RetardoCamaPlana
                .LeerAcuseDeRecibo = True
                .sBackgroundWorker = main.backgroundWorker
                'cursor ocupado
                main.ContadorIdentidad = 0
                ' Resets the shared cursor so the navigation commands start from the first result.
                main.Cursor = System.Windows.Input.Cursors.Wait
                main.BtnMostrarOpciones.IsEnabled = False
                main.EditorDocIdentidad.MostrarBotones(False)


                ' BackgroundWorker throws if it is already running. The Catch then undoes the
                ' busy-state changes made before the failure.
                main.backgroundWorker.RunWorkerAsync(main.DigiIdentidad)
            End With

        Catch ex As System.Exception
            MsgBox(ex.Message)

            ' Undoes the busy state from Execute and from the lines above: the cancel button and
            ' progress bar collapse, and the cursor, the options button and the editor buttons
            ' return.
            main.EstoyProcesandoDudosos = False
            main.btnCancelarProcesando.Visibility = Windows.Visibility.Collapsed
            main.progressBar.Visibility = Windows.Visibility.Collapsed
            main.Cursor = Cursors.Arrow
            main.BtnMostrarOpciones.IsEnabled = True
            main.EditorDocIdentidad.MostrarBotones(True)
        End Try
    End Sub


    Private Sub ProcesarDudosos(ByVal rutaDudosos As String, main As Main)
        Try

            main.bEstoyProcesandoDesdeEscaner = False

            'si hay documento abierto lo cerramos
            If main.DocumentoAbierto = 1 Then
                main.CerrarDocumento()
            End If


            main.btnCancelarProcesando.Visibility = Windows.Visibility.Visible

            main.progressBar.Visibility = Windows.Visibility.Visible

            'barra estado
            main.TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_ProcesarCarpetaSolo_TextoBarraEstado)


            'reseteamos la identidad
            main.DigiIdentidad = New ntnIdentidad()


            With main.DigiIdentidad.Procesar
                .ProcesarRutaCarpetaOriginales = rutaDudosos


                'meter parametros necesarios
                .ObtenerFoto = OpcionesFormatoSalida.Default.ObtenerFoto
                .ObtenerFirma = OpcionesFormatoSalida.Default.ObtenerFirma


                ' These helpers take main, not the With target, and run after the new ntnIdentidad
                ' is in place and before the worker starts.
                Dim asignsararPropiedades As New AsignarPropiedadesProcesar()
                asignsararPropiedades.AsignarPropiedades_ZonaImagenAnverso(main)
                asignsararPropiedades.AsignarPropiedades_ZonaImagenReverso(main)

                .EscanerOrigenPapel = OpcionesDigitalizacion.Default.OrigenPapel

                .EscanerObtenerSoloUnaCara = OpcionesDigitalizacion.Default.DigitalizacionUnaCara

                ' The front-side flag is set to 1 only when photo or signature is requested and
                ' single-sided scanning is on; otherwise the fresh object's value stays.
                If OpcionesFormatoSalida.Default.ObtenerFoto OrElse OpcionesFormatoSalida.Default.ObtenerFirma Then

                    'Y solo queremos obtener una cara
                    If OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
                        .EscanerObtenerSoloUnaCaraAnverso = 1
                    End If
                End If

                .EscanerObtenerVariosDocumentos = False

                .sBackgroundWorker = main.backgroundWorker


                ' The document type comes from Main here, whereas the receipt setup fixes it to
                ' the receipt zone.
                .ProcesarTipoDocEspecifico = main.LeerTipoDocEspecifico

                'cursor ocupado
                main.ContadorIdentidad = 0
                main.Cursor = System.Windows.Input.Cursors.Wait
                main.BtnMostrarOpciones.IsEnabled = False
                main.EditorDocIdentidad.MostrarBotones(False)
                main.backgroundWorker.RunWorkerAsync(main.DigiIdentidad)
            End With

        Catch ex As System.Exception
            MsgBox(ex.Message)

            main.EstoyProcesandoDudosos = False
            main.btnCancelarProcesando.Visibility = Windows.Visibility.Collapsed
            main.progressBar.Visibility = Windows.Visibility.Collapsed
            main.Cursor = Cursors.Arrow
            main.BtnMostrarOpciones.IsEnabled = True
            main.EditorDocIdentidad.MostrarBotones(True)
        End Try
    End Sub
End Class
