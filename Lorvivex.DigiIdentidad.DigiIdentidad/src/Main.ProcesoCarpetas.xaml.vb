' Runs batch processing of folders of scanned images on background workers and handles the
' worker's start, progress and completion. ProcesarCarpetaAcuseReciboSolo builds a fresh
' ntnIdentidad set up for acknowledgment-of-receipt pages and starts backgroundWorker. DoWork
' lists the sede and notificador folders, counts their jpg files and processes each folder through
' the shared DigiIdentidad object. ProgressChanged takes the latest processed document: it queues
' it for printing, shows it, fills its receipt data from its path and auto-processes it, removing
' it from the list when it is handled. RunWorkerCompleted restores the UI, then loads the first
' remaining document or shows a summary, prints the queue and deletes empty folders. The runs
' share NumtotalDoc, ContadorIdentidad, ResultadoAutoProcesarCarpeta, printHelper and
' EstoyProcesandoDudosos.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.CheckBox
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Hoteles
Imports Lorvivex.DigiIdentidad.Integracion.LOC.v02001
Imports System.Windows
Imports Lorvivex.kernel
Imports Lorvivex.DigiIdentidad.Integracion
Imports DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.LOPD
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports System.Drawing
Imports System.Globalization.NumberStyles
Imports Lorvivex.DigiIdentidad.Integracion.LOE.v01100
Imports Lorvivex.DigiIdentidad.Integracion.EXTRA
Imports Lorvivex.DigiIdentidad.Integracion.LOTE.v01000
Imports Lorvivex.DigiIdentidad.Integracion.SICOER.v01010
Imports System.Windows.Threading
Imports System.Windows.Interop
Imports System.Drawing.Printing

Partial Class Main
    Inherits System.Windows.Controls.Ribbon.RibbonWindow

    ''' <summary>
    ''' Starts a background run that reads only acknowledgment-of-receipt documents from the folder
    ''' of unprocessed images, with the UI locked until the worker completes.
    ''' </summary>
    Public Sub ProcesarCarpetaAcuseReciboSolo()
        Try
            Dim pathCarpeta As String
            pathCarpeta = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(True)

            ' An empty path ends the call silently; nothing has been disabled yet, so there is no
            ' UI state to restore.
            If String.IsNullOrEmpty(pathCarpeta) Then
                Exit Sub
            End If

            ' A missing folder is reported to the user, and the cursor, options button and editor
            ' buttons are put back in their idle state before leaving.
            If Not IO.Directory.Exists(pathCarpeta) Then
                MessageBox.Show(Localization.LocalizeResources.GetString(ResourceKeys.AcuseReciboNoHayCarpetaParaSede))
                Me.Cursor = System.Windows.Input.Cursors.Arrow
                BtnMostrarOpciones.IsEnabled = True
                EditorDocIdentidad.MostrarBotones(True)

                Exit Sub
            End If

            ' Marks this run as folder processing rather than scanner processing.
            bEstoyProcesandoDesdeEscaner = False
            ' Compruebo los casos en que tengo un documento abierto para asociarlo a alguna obra
            If DocumentoAbierto = 1 Then
                CerrarDocumento()
            End If
            btnCancelarProcesando.Visibility = Windows.Visibility.Visible
            progressBar.Visibility = Windows.Visibility.Visible
            TextoBarraEstado.Text = Localization.LocalizeResources.GetString(ResourceKeys.MainCodeBehind_ProcesarCarpetaSolo_TextoBarraEstado)

            ' Limpio la colección de documentos del objeto Kernel.DigiIdentidad para poder procesar nuevos documentos.

            DigiIdentidad = New ntnIdentidad
            ' The new kernel drops any documents from earlier runs; it is set to read only one
            ' side, the front, of each page, with no photo or signature extraction.
            DigiIdentidad.Procesar.ObtenerFoto = False
            DigiIdentidad.Procesar.ObtenerFirma = False
            DigiIdentidad.Procesar.EscanerOrigenPapel = OpcionesDigitalizacion.Default.OrigenPapel
            DigiIdentidad.Procesar.EscanerObtenerSoloUnaCara = True
            DigiIdentidad.Procesar.EscanerObtenerSoloUnaCaraAnverso = True
            DigiIdentidad.Procesar.EscanerObtenerVariosDocumentos = False
            DigiIdentidad.Procesar.EscanerMostrarVentanaConfiguracion = OpcionesDigitalizacion.Default.MostrarVentanConfiguracionEscaner
            ' Restricting the type to AcuseDeRecibo and turning on LeerAcuseDeRecibo makes the
            ' processor treat every page as a receipt.
            DigiIdentidad.Procesar.ProcesarTipoDocEspecifico = ntnTipoDocumento.AcuseDeRecibo
            DigiIdentidad.Procesar.EscanerRetardoCamaPlana = OpcionesDigitalizacion.Default.RetardoCamaPlana
            DigiIdentidad.Procesar.LeerAcuseDeRecibo = True
            ' The processor gets the same worker that will run DoWork, together with the folder to
            ' read.
            DigiIdentidad.Procesar.sBackgroundWorker = backgroundWorker
            DigiIdentidad.Procesar.ProcesarRutaCarpetaOriginales = pathCarpeta

            ' Resets the per-run document counter that ProgressChanged increments and uses for the
            ' progress bar.
            ContadorIdentidad = 0

            Me.Cursor = System.Windows.Input.Cursors.Wait

            ' The options button and editor buttons stay disabled for the whole run and are
            ' re-enabled in backgroundWorker_RunWorkerCompleted, or in the Catch below if starting
            ' fails.
            BtnMostrarOpciones.IsEnabled = False
            EditorDocIdentidad.MostrarBotones(False)
            Me.backgroundWorker.RunWorkerAsync(DigiIdentidad)

        Catch se As Exception
            ' Any failure while setting up or starting the worker shows the message and restores
            ' the idle UI.
            MsgBox(se.Message)
            Me.Cursor = System.Windows.Input.Cursors.Arrow
            BtnMostrarOpciones.IsEnabled = True
            EditorDocIdentidad.MostrarBotones(True)
        End Try

    End Sub

    ''' <summary>
    ''' Starts processing of the unprocessed-images folder on the scanner worker, reusing the
    ''' current DigiIdentidad object instead of creating a new one.
    ''' </summary>
    Friend Sub digitalizarCarpetaSinProcesar()
        Try
            EditorDocIdentidad.MostrarBotones(False)
            BtnMostrarOpciones.IsEnabled = False

            Me.Cursor = System.Windows.Input.Cursors.Wait

            ' Cleared here; backgroundWorker_RunWorkerCompleted shows its documents-processed
            ' message only when this flag is True.
            bMensajeCompletado = False
            ' Calling RunWorkerAsync on a BackgroundWorker that is still busy throws
            ' InvalidOperationException, so a busy worker gets a message and no second run.
            If backgroundWorkerEscanerSinProc.IsBusy Then
                MsgBox(Localization.LocalizeResources.GetString(ResourceKeys.MainCodeBehind_digitalizarCarpetaSinProcesar_MsgBoxProceso), MsgBoxStyle.Information, Localization.LocalizeResources.GetString(ResourceKeys.MainCodeBehind_digitalizarCarpetaSinProcesar_MsgBoxDigitalizar))
                backgroundWorkerEscanerSinProc.Dispose()
            Else
                progressBar.Visibility = Windows.Visibility.Visible
                Me.bEstoyProcesandoDesdeEscaner = True
                ' Points the shared processor at the scanner worker before starting it, replacing
                ' whatever worker an earlier run assigned.
                Me.DigiIdentidad.Procesar.sBackgroundWorker = Me.backgroundWorkerEscanerSinProc
                Me.backgroundWorkerEscanerSinProc.RunWorkerAsync(DigiIdentidad)
            End If
        Catch se As Exception
            MessageBox.Show(se.Message)
            EditorDocIdentidad.MostrarBotones(True)
            BtnMostrarOpciones.IsEnabled = True
            Me.Cursor = System.Windows.Input.Cursors.Arrow
        End Try
    End Sub

#Region "BackgroundWorker"
    ' 3 Métodos del objeto backgroundWorker que se encargan de setear el resultado del procesamiento.
    Private Sub backgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Stays Nothing until the Try creates it, so a failure before that leaves e.Result unset.
        Dim miresultadoCOM As Core.Resultado
        Dim carpetasAProcesarDictionary As List(Of String)

        miresultadoCOM = Nothing

        Try

            ' The print helper is created fresh only for normal runs with the scanning state
            ' active and automatic printing on; ProgressChanged queues documents into it and
            ' RunWorkerCompleted prints them.
            If Not EstoyProcesandoDudosos Then
                Dim estadoEscaneoIdentidad As New EstadoEscanIdentidad
                If estadoEscaneoIdentidad.EstaActivado = True Then
                    If OpcionesGeneral.Default.ImprimirAutomaticamente Then
                        printHelper = New PrintDocumentsHelper()
                        printHelper.IniciarProcesoImpresion()
                    End If
                End If
            Else
                'Si estoy procesando desde dudosos, pues no hay que imprimir
                Dim estadoEscaneoIdentidad As New EstadoEscanIdentidad
                If estadoEscaneoIdentidad.EstaActivado = True Then
                    If OpcionesGeneral.Default.ImprimirAutomaticamente Then
                        ' Clearing printHelper makes both ProgressChanged and RunWorkerCompleted
                        ' skip printing, since both check it for Nothing.
                        printHelper = Nothing
                    End If
                End If
            End If

            ' A new result object per run, so the totals that ProgressChanged accumulates and
            ' RunWorkerCompleted reads start at zero.
            ResultadoAutoProcesarCarpeta = New ResultadoAutoProcesar

            Dim miKernel As ntnIdentidad = CType(e.Argument, ntnIdentidad)
            miresultadoCOM = New Core.Resultado
            ' With NumtotalDoc at zero, the first ProgressChanged call takes its total from the
            ' reported value, unless the receipt branch below sets a count first.
            NumtotalDoc = 0


            ' In receipt mode, each sede folder is expanded into its notificador folders, and
            ' every one of them is processed separately.
            If CurrentConfig.AcuseReciboActivado Then
                carpetasAProcesarDictionary = New List(Of String)
                Dim dirCarpetasSede As New List(Of String)
                ' Dudoso runs reprocess the sedes' doubtful folders; normal runs use the regular
                ' sede folders.
                If EstoyProcesandoDudosos Then
                    dirCarpetasSede = _acuseReciboHelper.CargadorSedes.ListarDirectoriosSedesDudosos
                Else
                    ' En este punto tengo 'las carpetas de las sedes en este punto hay que procesar por un lado cada carpeta de notificadores
                    dirCarpetasSede = _acuseReciboHelper.CargadorSedes.ListarDirectoriosDeSedes
                End If

                Dim totalNumeroDeArchivos As Integer = 0
                SimpleLog.Log("Se procesárán las siguientes carpetas", False)
                ' Each notificador folder is collected for processing, and its jpg files are added
                ' to the sede's count and the overall total, which is also logged per sede.
                For Each carpetaSede In dirCarpetasSede
                    Dim carpetasNotificadoresDeSedes As List(Of String)
                    Dim numeroArchivosEnSede As Integer = 0

                    carpetasNotificadoresDeSedes = _acuseReciboHelper.CargadorNotificadores.ListarDirectoriosDeNotificadoresPorPathSede(carpetaSede)
                    ' Sumamos los número de archivos encontrados en cada carpeta (de notificador) y nos quedamos con el número r
                    For Each carpeta In carpetasNotificadoresDeSedes
                        carpetasAProcesarDictionary.Add(carpeta)
                        ' GetFiles without a SearchOption counts only files directly in the
                        ' notificador folder, not in its subfolders.
                        numeroArchivosEnSede += Directory.GetFiles(carpeta, "*.jpg").Count
                    Next

                    totalNumeroDeArchivos += numeroArchivosEnSede
                    SimpleLog.Log($"{carpetaSede} {numeroArchivosEnSede} archivos jpg", False)
                Next
                'fin de obtencion de carpetas

                If totalNumeroDeArchivos > 0 Then
                    ' A nonzero total becomes NumtotalDoc, so ProgressChanged skips its first-call
                    ' total logic; with no jpg files at all, no folder is processed.
                    Me.NumtotalDoc = totalNumeroDeArchivos
                    For Each carpeta In carpetasAProcesarDictionary
                        'quizás este método esté dando muchas vueltas y llamadas, pero considero que es el que menos problemas va a dar
                        DigiIdentidad.Procesar.ProcesarRutaCarpetaOriginales = carpeta
                        ' The processor is repointed at each folder in turn, and each call
                        ' replaces miresultadoCOM, so only the code from the last folder reaches
                        ' e.Result.
                        miresultadoCOM = DigiIdentidad.Procesar.ProcesarDesdeCarpeta()
                    Next

                End If
            Else
                'Sin acuse de recibo, sin tratamientos especiales
                miresultadoCOM = DigiIdentidad.Procesar.ProcesarDesdeCarpeta()
            End If

            ' Cancellation is checked only once, after every folder has been processed, and it
            ' leaves e.Result unset.
            If backgroundWorker.CancellationPending Then
                e.Cancel = True
            Else
                If miresultadoCOM.Codigo <> EResultado.Ok Then
                    ' Partial CMC7 reads, barcode, OCR and OMR failures are counted as success, so
                    ' completion goes through the normal summary path; any other code shows its
                    ' text and is passed on as the result.
                    If miresultadoCOM.Codigo = EResultado.ErrorCMC7LecturaParcial OrElse miresultadoCOM.Codigo = EResultado.ErrorCodigoBarras OrElse miresultadoCOM.Codigo = EResultado.ErrorOCR OrElse miresultadoCOM.Codigo = EResultado.OMR Then
                        miresultadoCOM.Codigo = EResultado.Ok
                    Else
                        ' En realidad son errores si el texto no está vacío.
                        MsgBox(miresultadoCOM.Texto)
                    End If
                End If
                ' backgroundWorker_RunWorkerCompleted compares this code with EResultado.Ok to
                ' choose between the cancelled and the summary branches.
                e.Result = miresultadoCOM.Codigo
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Selects the dudoso mode of the next run: which sede folders DoWork lists, whether printing
    ''' is set up, and whether ProgressChanged auto-processes documents; completion resets it to
    ''' False.
    ''' </summary>
    Friend Property EstoyProcesandoDudosos As Boolean
        Get
            Return Me._EstoyProcesandoDudosos
        End Get
        Set(ByVal value As Boolean)
            Me._EstoyProcesandoDudosos = value
        End Set
    End Property

    ''' <summary>
    ''' Runs when the folder worker finishes; the busy UI is always restored first, and then one of
    ''' three outcomes is handled: cancelled or failed code, worker exception, or success.
    ''' </summary>
    Private Sub backgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        Dim documento As ntnDocumentoIdentidad
        Try
            Me.Cursor = System.Windows.Input.Cursors.Arrow
            EditorDocIdentidad.MostrarBotones(True)
            BtnMostrarOpciones.IsEnabled = True
            ' The dudoso mode lasts for one run only, so the next run is a normal one unless it is
            ' set again.
            If EstoyProcesandoDudosos Then
                EstoyProcesandoDudosos = False
            End If
            If e.Cancelled = True OrElse e.Result <> Core.EResultado.Ok Then 'El cancelled solo vale true si había generado e.Cancel = true (imposible en el actual framework, que no soporta BW.CancelAsync())
                ' With nothing left in DocumentosProcesados, the run is reported as cancelled and
                ' the document is reset.
                If Me.DigiIdentidad.Procesar.DocumentosProcesados.Count = 0 Then
                    MessageBox.Show(Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesoCancelado), Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesoCanceladoProcesarCarpeta), MessageBoxButton.OK, MessageBoxImage.Information)
                    ResetDocumento()
                    bEstoyProcesandoDesdeCarpeta = False

                ElseIf MessageBox.Show(Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_RunWorkerCompleted_MsgBoxDeseaProcesar), Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesarCarpeta), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then

                    documento = New ntnDocumentoIdentidad

                    ' The first remaining document is loaded into the editor and the viewer;
                    ' auto-processed documents were already removed from the list in
                    ' ProgressChanged.
                    documento = CType(Me.DigiIdentidad.Procesar.DocumentosProcesados(0), ntnDocumentoIdentidad)
                    Me.EditorDocIdentidad.CargarDocumento(documento)
                    Me.VisorDNI.CargarDocumento(documento, Me.ZonaAreaAnverso, Me.ZonaAreaReverso)
                    Me.ContadorIdentidad = 0
                    Me.TextoBarraEstado.Text = Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstadoText1) & " " & Me.DigiIdentidad.Procesar.DocumentosProcesados.Count.ToString & " " & Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstadoText2)

                    '10.04.2017 dado que no se usa el doble visor, ocultamos el doble visor y mostramos el cara a mostra
                    If (OpcionesDigitalizacion.Default.DigitalizacionUnaCara OrElse documento.TipoDeDocumento = ntnTipoDocumento.PasaporteEspañol) AndAlso OpcionesFormatoSalida.Default.ObtenerFoto = False AndAlso OpcionesFormatoSalida.Default.ObtenerFirma = False Then 'Casos especiales
                        ' Single-side scanning or a Spanish passport, with neither photo nor
                        ' signature wanted, shows only the first viewer; otherwise CaraAMostrar
                        ' picks front only, back only or both.
                        Me.VisorDNI.MostrarSoloVisor1()
                        ' Añado que obvie el resto ya que el pasaporte no tiene reverso y las medidas dan error.
                    ElseIf OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloAnverso Then
                        Me.VisorDNI.MostrarSoloVisor1()
                    ElseIf OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloReverso Then
                        Me.VisorDNI.MostrarSoloVisor2()
                    Else
                        Me.VisorDNI.MostrarAmbosVisores()
                    End If

                Else
                    ' Answering No, or the default, discards the remaining documents.
                    Me.ResetDocumento()
                    bEstoyProcesandoDesdeCarpeta = False
                End If
            ElseIf Not e.Error Is Nothing Then
                ' Reached only when the run was not cancelled and its code was Ok but the worker
                ' still reported an exception.
                MessageBox.Show(e.Error.Message, Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_RunWorkerCompleted_MsgBoxErrorProcesar))
            Else
                ' Success path, where the totals that ProgressChanged gathered in
                ' ResultadoAutoProcesarCarpeta decide what to show.
                Dim autoProcesador As New AutoProcesador

                ' No documents were counted at all; a single leftover document in the list is also
                ' reset.
                If Me.ResultadoAutoProcesarCarpeta.NumeroDocumentosTotales = 0 Then
                    MessageBox.Show(Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_RunWorkerCompleted_MsgBoxNoSeHa), Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_RunWorkerCompleted_MsgBoxDocumentosNo), MessageBoxButton.OK, MessageBoxImage.Information)
                    bEstoyProcesandoDesdeCarpeta = False

                    If Me.DigiIdentidad.Procesar.DocumentosProcesados.Count = 1 Then
                        ResetDocumento()
                    End If
                ElseIf Me.ResultadoAutoProcesarCarpeta.NumeroDocumentosAValidarPorUsuario > 0 Then

                    ' The completion message appears only if bMensajeCompletado was set elsewhere;
                    ' digitalizarCarpetaSinProcesar clears it.
                    If bMensajeCompletado Then
                        MessageBox.Show(Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesadoReaLizado), Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_RunWorkerCompleted_MsgBoxDocumentosProcesados), MessageBoxButton.OK, MessageBoxImage.Information)
                    End If

                    Dim lastDigiId As New ntnDocumentoIdentidad
                    ' Documents that need user validation are the ones still in the list, so the
                    ' first one is opened for editing.
                    lastDigiId = CType(Me.DigiIdentidad.Procesar.DocumentosProcesados(0), ntnDocumentoIdentidad)

                    Me.EditorDocIdentidad.CargarDocumento(lastDigiId)
                    Me.VisorDNI.CargarDocumento(lastDigiId, Me.ZonaAreaAnverso, Me.ZonaAreaReverso)

                    If (OpcionesDigitalizacion.Default.DigitalizacionUnaCara OrElse lastDigiId.TipoDeDocumento = ntnTipoDocumento.PasaporteEspañol) AndAlso OpcionesFormatoSalida.Default.ObtenerFoto = False AndAlso OpcionesFormatoSalida.Default.ObtenerFirma = False Then 'Casos especiales
                        Me.VisorDNI.MostrarSoloVisor1()
                        ' Añado que obvie el resto ya que el pasaporte no tiene reverso y las medidas dan error.
                    ElseIf ModoAcuseRecibo() Then
                        ' 09.05.2018 -> las imégenes necesarias del acuse de recibo (positivo o negativo) s
                        ' si llega aquí es porque está en modo acuse de recibo solo por anverso.
                        Me.VisorDNI.MostrarSoloVisor1()
                    ElseIf OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloAnverso Then
                        Me.VisorDNI.MostrarSoloVisor1()
                    ElseIf OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloReverso Then
                        Me.VisorDNI.MostrarSoloVisor2()
                    Else
                        Me.VisorDNI.MostrarAmbosVisores()
                    End If

                    ' Resetting the counter here starts the user's validation pass from zero.
                    Me.ContadorIdentidad = 0
                    ' When some documents went to dudoso, the auto-processor builds the status
                    ' text; otherwise it just reports how many documents remain processed.
                    If Me.ResultadoAutoProcesarCarpeta.NumeroDocumentosDudosos > 0 Then
                        Me.TextoBarraEstado.Text = autoProcesador.CrearMensajeAutoProcesar(Me.ResultadoAutoProcesarCarpeta)
                    Else
                        Me.TextoBarraEstado.Text = Localization.LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_TextoBarraEstadoText1) & " " & Me.DigiIdentidad.Procesar.DocumentosProcesados.Count.ToString & " " & Localization.LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_TextoBarraEstadoText2)
                    End If
                Else
                    ' Every document was handled automatically, so the editor is re-enabled and
                    ' the summary replaces the status text.
                    EditorDocIdentidad.MostrarBotones(True)
                    bEstoyProcesandoDesdeCarpeta = False
                    Me.TextoBarraEstado.Text = autoProcesador.CrearMensajeAutoProcesar(Me.ResultadoAutoProcesarCarpeta)
                    ActualizarVentanaMain()
                    Dim estadoEscaneoIdentidad As New EstadoEscanIdentidad
                    If estadoEscaneoIdentidad.EstaActivado = True Then
                        ' AbrirDNIHelper is handed to AutoProcesar for each document; here it
                        ' opens the DNI viewer once and is then cleared so a later run does not
                        ' reuse it.
                        If OpcionesGeneral.Default.AbrirVisorDNI = True AndAlso Me.AbrirDNIHelper IsNot Nothing Then
                            Me.AbrirDNIHelper.AbriVisorconDNI()
                            AbrirDNIHelper = Nothing
                        End If
                    End If

                    ' The SVED checker, also handed to AutoProcesar during progress, processes its
                    ' collected list once and is then cleared.
                    If OpcionesSVED.Default.Activado = True AndAlso Me.VerficiarSved IsNot Nothing Then
                        Me.VerficiarSved.ProcesarLista()
                        VerficiarSved = Nothing
                    End If
                    bEstoyProcesandoDesdeCarpeta = False

                    ' Outside receipt mode, empty subfolders are removed from the folder that
                    ' holds the unprocessed-images folder.
                    If Not ModoAcuseRecibo() Then
                        'Eliminamos las carpetas vacias del sistema.
                        Dim carpeta As String
                        Dim carpetas As String()

                        carpeta = Path.GetDirectoryName(ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(False))
                        carpetas = Directory.GetDirectories(carpeta)

                        For Each carpetaLoop In carpetas
                            ' The match is case-sensitive, so only subfolders whose path contains
                            ' "Dudoso" exactly are kept whether empty or not.
                            If carpetaLoop.Contains("Dudoso") = False Then
                                ' Files in its subfolders count too, so the recursive delete below
                                ' removes only a tree that holds no file at all.
                                If Directory.GetFiles(carpetaLoop, "*", SearchOption.AllDirectories).Any = False Then
                                    Directory.Delete(carpetaLoop, True)
                                End If
                            End If
                        Next
                    End If


                End If

                'Imprimimos los documentos en cola.
                If New EstadoEscanIdentidad().EstaActivado() AndAlso OpcionesGeneral.Default.ImprimirAutomaticamente AndAlso printHelper IsNot Nothing Then
                    ' Prints everything ProgressChanged queued, and only when the helper was
                    ' created for this run in DoWork.
                    printHelper.ImprimirDocumentos()
                End If

            End If

            ' Called on every outcome that reaches this point, before the final clean-up.
            ArchivoCreado(Nothing, Nothing)
            ' 07.06.2018 -> Nueva lógica para el cierre de la barra de estado y del panel común
            bEstoyProcesandoDesdeCarpeta = False
            ' The cancel button and progress bar are hidden and reset for every outcome, so the
            ' next run starts from an empty bar.
            btnCancelarProcesando.Visibility = Windows.Visibility.Collapsed
            progressBar.Value = 0
            progressBar.Visibility = Windows.Visibility.Collapsed

            ' Brings the main window back to the front once the batch ends.
            Me.Activate()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Totals for the current folder run, replaced in DoWork and then updated by ProgressChanged
    ''' and by the auto-processor.
    ''' </summary>
    Public Property ResultadoAutoProcesarCarpeta() As ResultadoAutoProcesar
        Get
            Return Me._ResultadoAutoProcesarCarpeta
        End Get
        Set(ByVal value As ResultadoAutoProcesar)
            Me._ResultadoAutoProcesarCarpeta = value
        End Set
    End Property


    ''' <summary>
    ''' Handles each progress report as the arrival of one processed document: it sets the total on
    ''' the first call, prints, shows, completes, auto-processes and counts the document.
    ''' </summary>
    Private Sub backgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)

        Dim autoProcesador As New AutoProcesador

        Try

            'La primera llamada a ProgressChanged lleva el número total de documentos que se procesarán.
            If NumtotalDoc = 0 Then
                ' When DoWork has not set a total, the first report carries it; the status text
                ' shows that raw value, and for two-sided scanning the total is then halved, so 10
                ' reported images mean 5 documents.
                NumtotalDoc = e.ProgressPercentage
                Me.TextoBarraEstado.Text = NumtotalDoc & " " & Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_ProgressChanged_TextoBarraEstadoText)

                ' Si es a dos caras pues divido entre 2 para obtener el número real de documentos a procesar
                If OpcionesDigitalizacion.Default.DigitalizacionUnaCara = False Then
                    'El numero total de documentos, que es par, se divide entre 2 para sacar el total real de documentos.
                    NumtotalDoc /= 2
                End If

            End If

            Dim miDocumentoDosCaras As ntnDocumentoIdentidad
            ' The newest entry in DocumentosProcesados is taken to be the document this report is
            ' about.
            miDocumentoDosCaras = CType(Me.DigiIdentidad.Procesar.DocumentosProcesados.LastOrDefault, ntnDocumentoIdentidad)
            ' A report with no document leaves the counter and progress bar unchanged.
            If miDocumentoDosCaras Is Nothing Then
                Exit Sub
            End If

            Dim estadoEscaneoIdentidad As New EstadoEscanIdentidad

            If estadoEscaneoIdentidad.EstaActivado AndAlso OpcionesGeneral.Default.ImprimirAutomaticamente AndAlso printHelper IsNot Nothing Then
                ' Queued only in runs where DoWork created the print helper.
                printHelper.AnadirDocumentoAImpresion(miDocumentoDosCaras)
            End If
            If OpcionesGeneral.Default.ActivarAnimaciones Then
                ' With animations on and auto-processing off, each document is shown as it
                ' arrives, with the same viewer choice used at completion.
                If EstadoAutoprocesar.NoAutoProcesar Then
                    Me.VisorDNI.CargarDocumento(miDocumentoDosCaras, Me.ZonaAreaAnverso, Me.ZonaAreaReverso)

                    '10.04.2017 dado que no se usa el doble visor, ocultamos el doble visor y mostramos el cara a mostra
                    If (OpcionesDigitalizacion.Default.DigitalizacionUnaCara OrElse miDocumentoDosCaras.TipoDeDocumento = ntnTipoDocumento.PasaporteEspañol) AndAlso OpcionesFormatoSalida.Default.ObtenerFoto = False AndAlso OpcionesFormatoSalida.Default.ObtenerFirma = False Then 'Casos especiales
                        Me.VisorDNI.MostrarSoloVisor1()
                        ' Añado que obvie el resto ya que el pasaporte no tiene reverso y las medidas dan error.
                    ElseIf OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloAnverso Then
                        Me.VisorDNI.MostrarSoloVisor1()
                    ElseIf OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloReverso Then
                        Me.VisorDNI.MostrarSoloVisor2()
                    Else
                        Me.VisorDNI.MostrarAmbosVisores()
                    End If
                End If
            End If

            ' In receipt mode, a document that has a receipt result gets its dates, sede,
            ' notificador and counter from the helper that reads them from the document's path.
            If Not IsNothing(Me.CurrentConfig) Then
                ' Acuse de recibo
                If Me.CurrentConfig.AcuseReciboActivado Then
                    ' Aquí me entra un documento de identidad que no lleva ningún dato, igual habría que cogerle la información de la carpeta donde está él.
                    ' Esto signica que hay que sacar de alguna forma los datos sobre la sede el notificador y el número de acuse, para identificarle y actualizar el
                    ' el estado y grabar la imagen correspondiente en la sede.
                    ' Tengo que cotejar que el acuse de recibo tiene esos campos informados.
                    If Not IsNothing(miDocumentoDosCaras.ResultadoAcuseRecibo) Then
                        ' Tengo que tomar la decisión que los datos de la ruta obvian  
                        Dim itemsAcusePath As AcuseReciboHelper.ItemsAcusePath

                        itemsAcusePath = Me._acuseReciboHelper.ExtraerItemsAcuseReciboPath(miDocumentoDosCaras)

                        miDocumentoDosCaras.ResultadoAcuseRecibo.FechaResultado = itemsAcusePath.FechaResultado
                        miDocumentoDosCaras.ResultadoAcuseRecibo.FechaEscaneo = itemsAcusePath.FechaEscaneo
                        miDocumentoDosCaras.ResultadoAcuseRecibo.Sede = itemsAcusePath.Sede
                        miDocumentoDosCaras.ResultadoAcuseRecibo.Notificador = itemsAcusePath.Notificador
                        miDocumentoDosCaras.ResultadoAcuseRecibo.Contador = itemsAcusePath.Contador
                    End If
                End If
            End If

            ' In normal runs, each document is auto-processed and its outcome is added to the run
            ' totals, which also marks the run as auto-processed.
            If Not Me.EstoyProcesandoDudosos Then
                With autoProcesador
                    Dim autoProcesadorResult As ResultadoAutoprocesarElemento
                    autoProcesadorResult = .AutoProcesar(miDocumentoDosCaras, Me.AbrirDNIHelper, Me.VerficiarSved)


                    .AñadirElementoAResultado(autoProcesadorResult, Me.ResultadoAutoProcesarCarpeta)


                    If Not IsNothing(Me.ResultadoAutoProcesarCarpeta) Then
                        Me.ResultadoAutoProcesarCarpeta.SeAutoProceso = True
                    End If

                    ' Documents that were auto-processed or moved to dudoso leave the list, so
                    ' only documents that need validation are left for RunWorkerCompleted to load.
                    If autoProcesadorResult = ResultadoAutoprocesarElemento.AutoprocesadoConExito Or autoProcesadorResult = ResultadoAutoprocesarElemento.MovidoADudoso Then
                        Me.DigiIdentidad.Procesar.DocumentosProcesados.Remove(miDocumentoDosCaras)
                        Me.DigiIdentidad.Procesar.DocumentoProcesado = Nothing
                    End If

                End With
            Else

                ' In dudoso runs nothing is auto-processed; every document counts toward the total
                ' and toward user validation.
                Me.ResultadoAutoProcesarCarpeta.NumeroDocumentosAValidarPorUsuario += 1
                Me.ResultadoAutoProcesarCarpeta.NumeroDocumentosTotales += 1
                Me.ResultadoAutoProcesarCarpeta.SeAutoProceso = False
            End If

            ' Counted after auto-processing, so documents that were removed from the list still
            ' advance the progress bar.
            Me.ContadorIdentidad += 1 ' Incrementa una unidad el numero de personas ya tratadas

            ' While below the estimate, progress is counter over total, so 3 of 8 gives 37.5; once
            ' the count reaches the estimate, the reported percentage is used and the counter is
            ' shown as both done and total.
            If NumtotalDoc > ContadorIdentidad Then
                progressBar.Value = (Me.ContadorIdentidad / Me.NumtotalDoc) * 100
                Me.TextoBarraEstado.Text = Me.ContadorIdentidad.ToString & " " & Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_ProgressChanged_TextoBarraEstadoTextDocumentosEstimados1) & " " & Me.NumtotalDoc & " " & Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_ProgressChanged_TextoBarraEstadoTextDocumentosEstimados2)
            Else
                progressBar.Value = e.ProgressPercentage
                Me.TextoBarraEstado.Text = Me.ContadorIdentidad.ToString & " " & Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_ProgressChanged_TextoBarraEstadoTextDocumentosEstimados1) & " " & Me.ContadorIdentidad & " " & Localization.LocalizeResources.GetString(ResourceKeys.Main_backgroundWorker_ProgressChanged_TextoBarraEstadoTextDocumentosEstimados2)
            End If

        Catch ex As Exception
            ' Errors are logged as message and full trace, then shown, and the next report is
            ' still handled.
            SimpleLog.Log(ex.Message, False)
            SimpleLog.Log(ex.ToString(), False)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

End Class
