' Runs the main window's scanner work on two BackgroundWorkers: one scans and processes identity
' documents, the other only digitizes a chosen number of documents. Each DoWork handler runs the
' blocking scan on the worker thread and turns the result code into e.Result, remapping some codes
' so that the RunWorkerCompleted handler picks the intended branch. ProgressChanged decodes stage
' numbers and counts packed into ProgressPercentage into the status bar and progress bar. The
' handlers share NumtotalDoc, ContadorIdentidad, printHelper, bEstoyProcesandoDesdeEscaner and
' DigiIdentidad.Procesar.DocumentosProcesados. printHelper is created in DoWork, fed in
' ProgressChanged and used for printing in RunWorkerCompleted, so that order must hold.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Microsoft.Windows.Controls
Imports Microsoft.Windows.Controls.Ribbon

Imports Lorvivex.DigiIdentidad.Api
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.DigiIdentidad.ProcesamientoMultiple
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.DigiIdentidad.Integracion.SVED.Nexo
Imports Lorvivex.DigiIdentidad.Localization

Partial Public Class Main
    Inherits RibbonWindow

#Region "Metodos del DigiIdentidad"

    ''' <summary>
    ''' Worker-thread half of scan-and-process. It runs the scan, renames and moves
    ''' acknowledgement-of-receipt images when that mode is on, then reports a result code, or sets
    ''' Cancel, for RunWorkerCompleted to act on.
    ''' </summary>
    Private Sub backgroundWorkerEscaner_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try


            ' The print helper is created before scanning so that ProgressChanged can queue each
            ' finished document and RunWorkerCompleted can print them; both later check
            ' printHelper IsNot Nothing under the same two conditions.
            If (New EstadoEscanIdentidad).EstaActivado() AndAlso OpcionesGeneral.Default.ImprimirAutomaticamente Then
                printHelper = New PrintDocumentsHelper()
                printHelper.IniciarProcesoImpresion()
            End If

            Dim idntdaux As ntnIdentidad = CType(e.Argument, ntnIdentidad)

            Dim oRsldo As New Resultado

            ' Zero is the marker that ProgressChanged uses for "total not yet known": the first
            ' 1xx or 2xx report after a reset is read as an image count, not as progress.
            NumtotalDoc = 0

            ' Blocks this worker until scanning and processing end; the documents it produced are
            ' read from DigiIdentidad.Procesar.DocumentosProcesados afterwards.
            oRsldo = DigiIdentidad.Procesar.ProcesarDesdeEscaner

            If CurrentConfig.AcuseReciboActivado Then
                ' Every processed document gets the same sede, dates and notifier from the last
                ' requested receipt info, but its own counter, because
                ' LeerAumentarContadorEscaneos is called once per document for that sede and
                ' today's date.
                For Each doc As IntnDocumentoIdentidad In DigiIdentidad.Procesar.DocumentosProcesados
                    doc.ResultadoAcuseRecibo.Contador = CStr(_acuseReciboHelper.CargadorSedes.LeerAumentarContadorEscaneos(AcuseReciboUltimaInfoSolicitada.Sede, Date.Today))
                    doc.ResultadoAcuseRecibo.FechaEscaneo = AcuseReciboUltimaInfoSolicitada.FechaEscaneo
                    doc.ResultadoAcuseRecibo.FechaResultado = AcuseReciboUltimaInfoSolicitada.FechaNotificacion
                    doc.ResultadoAcuseRecibo.Notificador = AcuseReciboUltimaInfoSolicitada.Notificador
                    doc.ResultadoAcuseRecibo.Sede = AcuseReciboUltimaInfoSolicitada.Sede
                    ' FechaResultado and FechaEscaneo are read through .Value, so the requested
                    ' info must carry both dates; an empty one throws, leaves DoWork and reaches
                    ' RunWorkerCompleted as e.Error.
                    Dim docFilename = _acuseReciboHelper.BuildFileName(doc.ResultadoAcuseRecibo.FechaResultado.Value, doc.ResultadoAcuseRecibo.FechaEscaneo.Value, doc.ResultadoAcuseRecibo.Contador)
                    Dim docPath = Path.Combine(_acuseReciboHelper.CargadorSedes.GetSedePath(doc.ResultadoAcuseRecibo.Sede), doc.ResultadoAcuseRecibo.Notificador, docFilename)
                    SimpleLog.Log(String.Format("Guardando imagen escaneada {0} como {1}", doc.RutaImagenAnverso, docPath), False)
                    ' File.Move throws if the target file exists or the notifier folder is
                    ' missing; documents moved earlier in the loop stay moved. RutaImagenAnverso
                    ' is updated afterwards so later steps read the image at its new path.
                    File.Move(doc.RutaImagenAnverso, docPath)
                    doc.RutaImagenAnverso = docPath

                Next
            End If
            ' Cancellation is checked only after processing and file moves have finished, so a
            ' cancelled run can still have produced and moved documents.
            If backgroundWorkerEscaner.CancellationPending = True Then
                e.Cancel = True
                EditorDocIdentidad.MostrarBotones(True)
            Else
                If Not oRsldo.Codigo = EResultado.Ok Then
                    ' The three "no document" codes are turned into Ok so that RunWorkerCompleted
                    ' goes down its normal path, where the AutoProcesador totals decide what to
                    ' show (for example, the no-documents message when the total is 0).
                    If oRsldo.Codigo = EResultado.NINGUN_DOCUMENTO_SELECCIONADO OrElse oRsldo.Codigo = EResultado.NINGUN_DOCUMENTO_LIBRE OrElse oRsldo.Codigo = EResultado.NINGUN_DOCUMENTO_DETECTADO Then
                        oRsldo.Codigo = EResultado.Ok
                    ElseIf oRsldo.Codigo = EResultado.CODIGO_FOTO AndAlso Not oRsldo.Texto = "TWRC_SUCCESS" Then
                        MessageBox.Show(oRsldo.Texto, LocalizeResources.GetString(ResourceKeys.Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesarDesdeEscaner), MessageBoxButton.OK, MessageBoxImage.Information)
                    ElseIf oRsldo.Codigo = EResultado.PROCESO_CANCELADO Then
                        MessageBox.Show(LocalizeResources.GetString(ResourceKeys.Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesoCancelado) + Chr(13) + oRsldo.Texto, LocalizeResources.GetString(ResourceKeys.Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesarDesdeEscaner), MessageBoxButton.OK, MessageBoxImage.Information)
                        ' Remapped so that RunWorkerCompleted takes its user-cancel branch, which
                        ' offers to open any documents processed before the cancel.
                        oRsldo.Codigo = EResultado.CANCELADO_POR_USUARIO
                    ElseIf oRsldo.Codigo = EResultado.TIEMPO_ESPERA_EXCEDIDO Then
                        MessageBox.Show(oRsldo.Texto, LocalizeResources.GetString(ResourceKeys.Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesar), MessageBoxButton.OK, MessageBoxImage.Information)
                    End If
                End If
                ' Codes not handled above reach RunWorkerCompleted unchanged and send it to the
                ' branch that resets the document.
                e.Result = oRsldo.Codigo
            End If
        Catch ex As Exception
            ' The rethrown exception is caught by BackgroundWorker and passed to
            ' RunWorkerCompleted as e.Error.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' UI-thread half of scan-and-process. It restores the controls, runs automatic processing on
    ''' the scanned documents, then picks one outcome: reset, open the first document for
    ''' validation, handle a cancel, report an error, or finish the batch.
    ''' </summary>
    Private Sub backgroundWorkerEscaner_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            Me.Cursor = Cursors.Arrow
            EditorDocIdentidad.MostrarBotones(True)
            BtnMostrarOpciones.IsEnabled = True
            Dim autoProcesador As New AutoProcesador
            Dim resultadoAutoProcesado As ResultadoAutoProcesar
            ' AutoProcesar runs in every case, even after a cancel or an error, and before any
            ' branch; its counts of total, to-validate and doubtful documents drive the branches
            ' below.
            resultadoAutoProcesado = autoProcesador.AutoProcesar(DigiIdentidad.Procesar, AbrirDNIHelper, VerficiarSved)
            ' Verificamos si se ha cancelado el procesamiento de los documentos que se envian al evento DoWork
            If Not e.Cancelled AndAlso e.Error Is Nothing AndAlso e.Result <> EResultado.OK AndAlso e.Result <> EResultado.CANCELADO_POR_USUARIO AndAlso e.Result <> EResultado.NINGUN_DOCUMENTO_AUTOMATICO Then

                ' Reached for any other failing code. The order of checks above matters: e.Result
                ' is read only after Cancelled and Error are known to be clear, because the Result
                ' getter throws when the run was cancelled or failed.
                ResetDocumento()
                bEstoyProcesandoDesdeEscaner = False
                ActualizarVentanaMain()

            Else
                ' No document could be handled automatically but some await the user. The first
                ' one is opened for editing, and bEstoyProcesandoDesdeEscaner stays set while the
                ' user validates.
                If Not e.Cancelled AndAlso e.Error Is Nothing AndAlso e.Result = EResultado.NINGUN_DOCUMENTO_AUTOMATICO AndAlso resultadoAutoProcesado.NumeroDocumentosAValidarPorUsuario > 0 Then
                    If DocumentoAbierto = 1 Then
                        CerrarDocumento()
                        EditorDocIdentidad.MostrarBotones(True)
                    End If
                    Dim docabrir As ntnDocumentoIdentidad
                    docabrir = DigiIdentidad.Procesar.DocumentosProcesados.Item(0)
                    ' Makes sure the editor never receives a document whose receipt data is
                    ' Nothing.
                    If IsNothing(docabrir.ResultadoAcuseRecibo) Then
                        docabrir.ResultadoAcuseRecibo = New AcuseRecibo
                    End If
                    EditorDocIdentidad.CargarDocumento(docabrir)
                    VisorDNI.CargarDocumento(docabrir)
                Else
                    ' OrElse stops at Cancelled = True, so e.Result is read only for runs that
                    ' were neither cancelled nor failed.
                    If e.Cancelled = True OrElse (e.Error Is Nothing AndAlso e.Result = EResultado.CANCELADO_POR_USUARIO) Then
                        ' The cancel came before any document was produced, so there is nothing to
                        ' offer and scanning mode is left.
                        If (DigiIdentidad.Procesar.DocumentosProcesados.Count() = 0) Then
                            MessageBox.Show(LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxProcesoCancelado), LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxProcesarDesde), MessageBoxButton.OK, MessageBoxImage.Information)
                            ResetDocumento()
                            bEstoyProcesandoDesdeEscaner = False
                        Else
                            ' No is the default button; Yes opens the first document already
                            ' processed and shows how many there are.
                            If MessageBox.Show(LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxDeseaProcesar), LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_ProcesarDesde), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                                Dim documentoId As New ntnDocumentoIdentidad
                                documentoId = DigiIdentidad.Procesar.DocumentosProcesados.Item(0)
                                EditorDocIdentidad.CargarDocumento(documentoId)
                                VisorDNI.CargarDocumento(documentoId, ZonaAreaAnverso, ZonaAreaReverso)
                                ContadorIdentidad = 0
                                TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_TextoBarraEstadoText1) + " " + DigiIdentidad.Procesar.DocumentosProcesados.Count.ToString + " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_TextoBarraEstadoText2)
                                ' Face choice: single-sided scans and marginal notes with neither
                                ' photo nor signature requested show only the first viewer;
                                ' otherwise CaraAMostrar picks front, back or both. For example, a
                                ' double-sided scan with SoloReverso shows only the second viewer.
                                If OpcionesDigitalizacion.Default.DigitalizacionUnaCara OrElse documentoId.TipoDeDocumento = ntnTipoDocumento.notas_marginales Then
                                    If Not OpcionesFormatoSalida.Default.ObtenerFoto AndAlso Not OpcionesFormatoSalida.Default.ObtenerFirma Then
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
                            Else
                                ' The user declined to review the partial batch, so it is
                                ' discarded like a failed run.
                                ResetDocumento()
                                bEstoyProcesandoDesdeEscaner = False
                            End If
                        End If
                    Else
                        ' An exception from DoWork, such as a failed file move, ends scanning mode
                        ' without resetting the loaded document.
                        If Not e.Error Is Nothing Then
                            MessageBox.Show(e.Error.Message, LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxError))
                            bEstoyProcesandoDesdeEscaner = False
                        Else
                            ' Reached with Ok, including the remapped "no document" codes, or with
                            ' NINGUN_DOCUMENTO_AUTOMATICO when nothing awaits the user.
                            If resultadoAutoProcesado.NumeroDocumentosTotales = 0 Then
                                MessageBox.Show(LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxNoSeHa), LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxDocumentos), MessageBoxButton.OK, MessageBoxImage.Information)
                                bEstoyProcesandoDesdeEscaner = False
                            Else
                                ' Some documents need user validation. The first one is loaded
                                ' with the zone areas, and the scanning flag stays set so the
                                ' validation flow can continue.
                                If resultadoAutoProcesado.NumeroDocumentosAValidarPorUsuario > 0 Then
                                    If DocumentoAbierto = 1 Then
                                        CerrarDocumento()
                                        EditorDocIdentidad.MostrarBotones(True)
                                    End If
                                    Dim documentoId As New ntnDocumentoIdentidad
                                    documentoId = DigiIdentidad.Procesar.DocumentosProcesados.Item(0)
                                    EditorDocIdentidad.CargarDocumento(documentoId)
                                    VisorDNI.CargarDocumento(documentoId, ZonaAreaAnverso, ZonaAreaReverso)
                                    If OpcionesDigitalizacion.Default.DigitalizacionUnaCara OrElse documentoId.TipoDeDocumento = ntnTipoDocumento.notas_marginales Then
                                        If Not OpcionesFormatoSalida.Default.ObtenerFoto AndAlso Not OpcionesFormatoSalida.Default.ObtenerFirma Then
                                            VisorDNI.MostrarSoloVisor1()
                                        Else
                                            ' In acknowledgement-of-receipt mode only the first
                                            ' viewer is shown, whatever CaraAMostrar says; this
                                            ' check is what sets this branch apart from the
                                            ' user-cancel branch.
                                            If ModoAcuseRecibo() Then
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
                                        End If
                                    Else
                                        If ModoAcuseRecibo() Then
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

                                    End If
                                    ' Resets the counter that ProgressChanged raises per document
                                    ' so a later scan counts from zero.
                                    ContadorIdentidad = 0
                                    ' Doubtful documents get the AutoProcesador summary in the
                                    ' status bar instead of the plain processed count.
                                    If resultadoAutoProcesado.NumeroDocumentosDudosos > 0 Then
                                        TextoBarraEstado.Text = autoProcesador.CrearMensajeAutoProcesar(resultadoAutoProcesado)
                                    Else
                                        TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_TextoBarraEstadoText1) + " " + DigiIdentidad.Procesar.DocumentosProcesados.Count.ToString + " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_RunWorkerCompleted_TextoBarraEstadoText2)
                                    End If

                                    ActualizarVentanaMain()
                                Else
                                    ' Every document was handled automatically, so the batch is
                                    ' finished: scanning mode is left and the summary is shown.
                                    EditorDocIdentidad.MostrarBotones(True)
                                    bEstoyProcesandoDesdeEscaner = False
                                    TextoBarraEstado.Text = autoProcesador.CrearMensajeAutoProcesar(resultadoAutoProcesado)
                                    ActualizarVentanaMain()
                                    ' The DNI viewer helper is used once and then set to Nothing,
                                    ' so a later completion opens nothing unless a new helper has
                                    ' been assigned.
                                    If (New EstadoEscanIdentidad).EstaActivado() AndAlso OpcionesGeneral.Default.AbrirVisorDNI AndAlso Not AbrirDNIHelper Is Nothing Then
                                        AbrirDNIHelper.AbriVisorconDNI()
                                        AbrirDNIHelper = Nothing
                                    End If
                                    ' The SVED verification list is processed once and the
                                    ' reference cleared, in the same way as the DNI viewer helper.
                                    If OpcionesSVED.Default.Activado AndAlso Not VerficiarSved Is Nothing Then
                                        VerficiarSved.ProcesarLista()
                                        VerficiarSved = Nothing
                                    End If
                                End If
                            End If
                            ' Printing runs whenever no error occurred on this path, including
                            ' when the total is 0 or documents still await validation; it prints
                            ' whatever ProgressChanged queued.
                            If (New EstadoEscanIdentidad).EstaActivado() AndAlso OpcionesGeneral.Default.ImprimirAutomaticamente AndAlso printHelper IsNot Nothing Then
                                printHelper.ImprimirDocumentos()
                            End If

                        End If
                    End If
                End If
            End If
            ' The progress bar is cleared after every branch; it is not cleared when the handler
            ' ends in the Catch below.
            progressBar.Value = 0
            progressBar.Visibility = Windows.Visibility.Collapsed
        Catch ex As Exception
            ' Errors raised while updating the UI are shown, and the buttons are re-enabled so the
            ' window is not left locked.
            MessageBox.Show(ex.Message)
            EditorDocIdentidad.MostrarBotones(True)
            BtnMostrarOpciones.IsEnabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Decodes ProgressPercentage. Above 1000 means a flatbed countdown, 1 to 4 are setup stages,
    ''' 99 is image retrieval, 100 to 199 is the acquisition count and progress, 200 and up is the
    ''' processing count and progress, and other values count temporary-folder scans.
    ''' </summary>
    Private Sub backgroundWorkerEscaner_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try

            ' Countdown value: for example, 1003 with EscanerRetardoCamaPlana = 5 shows 3 of 5,
            ' and once the elapsed time reaches the delay the text switches to digitizing.
            If (e.ProgressPercentage > 1000) Then
                Dim tiempo As Integer
                tiempo = e.ProgressPercentage - 1000
                If tiempo < DigiIdentidad.Procesar.EscanerRetardoCamaPlana Then
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextoBarraEstadoTextTiempoDeEspera) + " " + CStr(tiempo) + " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextoBarraEstadDe) + " " + CStr(DigiIdentidad.Procesar.EscanerRetardoCamaPlana)
                Else
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextDigitalizando)
                End If
            Else
                ' Stages 1 to 4 each set the bar to the stage number and show that stage's text.
                If e.ProgressPercentage = 1 Then
                    progressBar.Value = e.ProgressPercentage
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextIniciando)
                ElseIf e.ProgressPercentage = 2 Then
                    progressBar.Value = e.ProgressPercentage
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextAbriendo)
                ElseIf e.ProgressPercentage = 3 Then
                    progressBar.Value = e.ProgressPercentage
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextFijando)
                ElseIf e.ProgressPercentage = 4 Then
                    progressBar.Value = e.ProgressPercentage
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextDigitalizando)
                ElseIf e.ProgressPercentage = 99 Then
                    ' 99 only changes the status text; the progress bar keeps its value.
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextObteniendo)
                ElseIf e.ProgressPercentage = 200 Then
                    ' Start of processing. Both counters are zeroed so the next report above 200
                    ' is read as the image count.
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextProcesando)
                    NumtotalDoc = 0
                    ContadorIdentidad = 0
                ElseIf e.ProgressPercentage >= 200 Then
                    ' First report after the reset gives the image count; double-sided scans halve
                    ' it into documents with CInt rounding. For example, 210 gives 10 images and 5
                    ' documents, and 207 gives 7 images and CInt(3.5) = 4.
                    If NumtotalDoc = 0 Then
                        NumtotalDoc = e.ProgressPercentage - 200
                        TextoBarraEstado.Text = CStr(NumtotalDoc) + " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextImagenes)
                        If Not OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
                            NumtotalDoc = CInt(NumtotalDoc / 2)
                        End If
                    Else
                        If DigiIdentidad.Procesar.DocumentosProcesados.Count > 0 Then
                            ' The last entry in DocumentosProcesados is taken as the document this
                            ' report refers to.
                            Dim docId As ntnDocumentoIdentidad = DigiIdentidad.Procesar.DocumentosProcesados.Item(DigiIdentidad.Procesar.DocumentosProcesados.Count - 1)
                            If (New EstadoEscanIdentidad).EstaActivado() AndAlso OpcionesGeneral.Default.ImprimirAutomaticamente AndAlso printHelper IsNot Nothing Then
                                ' Queues each processed document for the automatic print done in
                                ' RunWorkerCompleted.
                                printHelper.AnadirDocumentoAImpresion(docId)
                            End If
                            ' With animations and multi-document scanning on, each document is
                            ' shown as it finishes, using the same face rules as the completed
                            ' handler.
                            If OpcionesGeneral.Default.ActivarAnimaciones AndAlso OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentos Then
                                VisorDNI.CargarDocumento(docId, ZonaAreaAnverso, ZonaAreaReverso)
                                If OpcionesDigitalizacion.Default.DigitalizacionUnaCara OrElse docId.TipoDeDocumento = ntnTipoDocumento.notas_marginales Then
                                    If Not OpcionesFormatoSalida.Default.ObtenerFoto AndAlso Not OpcionesFormatoSalida.Default.ObtenerFirma Then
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
                            End If
                            ' Counts the document even when no animation ran; the bar shows the
                            ' raw value minus 200.
                            ContadorIdentidad += 1
                            progressBar.Value = e.ProgressPercentage - 200
                            ' Once the count reaches the computed total, the counter is shown as
                            ' its own total, so the text never reads as more than the total (for
                            ' example, 6 of 6 instead of 6 of 5).
                            If NumtotalDoc > ContadorIdentidad Then
                                TextoBarraEstado.Text = ContadorIdentidad.ToString + " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextDeDocumentos1) + " " + CStr(NumtotalDoc) + " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextDeDocumentos2)
                            Else
                                TextoBarraEstado.Text = ContadorIdentidad.ToString + " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextDeDocumentos1) + " " + CStr(ContadorIdentidad) + " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextDeDocumentos2)
                            End If
                        End If
                    End If
                ElseIf e.ProgressPercentage >= 100 Then
                    ' Acquisition phase, decoded like the 2xx range: first the image count (halved
                    ' for double-sided), then one increment per image obtained.
                    If NumtotalDoc = 0 Then
                        NumtotalDoc = e.ProgressPercentage - 100
                        TextoBarraEstado.Text = CStr(NumtotalDoc) + " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextImagenesDigitalizadas)
                        If Not OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
                            NumtotalDoc = CInt(NumtotalDoc / 2)
                        End If
                    Else
                        ContadorIdentidad += 1
                        progressBar.Value = e.ProgressPercentage - 100
                        TextoBarraEstado.Text = ContadorIdentidad.ToString + " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextImagenesObtenidas)
                    End If
                Else
                    ' Remaining values show a temporary-folder count of the value minus 4; for
                    ' example, 9 shows 5, and Trim removes the leading space that Str adds.
                    progressBar.Value = e.ProgressPercentage
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextDigitalizandoCarpetaTemporal1) + " " + Trim(Str(e.ProgressPercentage - 4)) + " " + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscaner_ProgressChanged_TextDigitalizandoCarpetaTemporal2)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Worker-thread scan without processing. It reads how many documents to digitize, runs the
    ''' scan, and always puts the document count back to 1.
    ''' </summary>
    Private Sub backgroundWorkerEscanerSinProc_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim idntdaux As ntnIdentidad = CType(e.Argument, ntnIdentidad)

            Dim oRsldo As New Resultado
            Dim NumeroDetectado As Integer = 1

            Dim numeroDocumentos As String = String.Empty

            ' The text box belongs to the UI thread, so it is read through its Dispatcher; Invoke
            ' blocks until the value has been copied.
            TxtNumDocDigitalizar.Dispatcher.Invoke(New Action(Sub()
                                                                  numeroDocumentos = TxtNumDocDigitalizar.Text
                                                              End Sub))
            ' Blank input keeps the default of 1. Text that is not a number makes TryParse set
            ' NumeroDetectado to 0, so it is set back to the default of 1 after the message.
            If ((Not String.IsNullOrEmpty(numeroDocumentos.Trim)) AndAlso (Not Integer.TryParse(numeroDocumentos, NumeroDetectado))) Then
                MsgBox(numeroDocumentos + LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_DoWork_MsgBoxNoEs))
                NumeroDetectado = 1
            End If
            ' Any integer that parses, including 0 or a negative number, is passed on as is;
            ' TryParse also accepts surrounding spaces.
            DigiIdentidad.Procesar.EscanerNumeroDocumentosAProcesar = NumeroDetectado

            ' Blocks this worker until the scan ends.
            oRsldo = DigiIdentidad.Procesar.EscanearDi

            If backgroundWorkerEscanerSinProc.CancellationPending = True Then
                e.Cancel = True
                ' The count goes back to 1 on both cancel and completion, so the number typed
                ' applies to this scan only.
                DigiIdentidad.Procesar.EscanerNumeroDocumentosAProcesar = 1
            Else

                If Not oRsldo.Codigo = EResultado.Ok Then
                    ' A failure whose text is "TWRC_SUCCESS" is not reported; other codes only
                    ' pass through to e.Result.
                    If oRsldo.Codigo = EResultado.RC_FAILURE Then
                        If Not oRsldo.Texto = "TWRC_SUCCESS" Then
                            MessageBox.Show(oRsldo.Texto, LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_DoWork_MsgBoxDigitalizar), MessageBoxButton.OK, MessageBoxImage.Information)
                        End If
                    End If
                End If

                DigiIdentidad.Procesar.EscanerNumeroDocumentosAProcesar = 1
                e.Result = oRsldo.Codigo
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' UI-thread completion for the scan-only worker. It reports cancel, error or success and
    ''' always leaves scanning mode, even if the handler itself throws.
    ''' </summary>
    Private Sub backgroundWorkerEscanerSinProc_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try

            ' Controls are restored only when the other worker, backgroundWorker, is idle, so that
            ' its run keeps the window locked.
            If Not backgroundWorker.IsBusy Then
                Me.Cursor = Cursors.Arrow
                EditorDocIdentidad.MostrarBotones(True)
                BtnMostrarOpciones.IsEnabled = True
            End If
            ' OrElse keeps e.Result from being read on a cancelled run, since that getter throws
            ' then.
            If e.Cancelled = True OrElse (e.Error Is Nothing AndAlso e.Result = EResultado.CANCELADO_POR_USUARIO) Then
                MessageBox.Show(LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesoCancelado), LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesarDesde), MessageBoxButton.OK, MessageBoxImage.Information)
            Else
                If Not e.Error Is Nothing Then
                    MessageBox.Show(e.Error.Message, LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_DoWork_MsgBoxErrorProcesar))
                Else
                    ' The completion message is optional and shown only when bMensajeCompletado is
                    ' set; the status text and window refresh always happen on success.
                    If bMensajeCompletado Then
                        MessageBox.Show(LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesoRealizado), LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesoRealizado2), MessageBoxButton.OK, MessageBoxImage.Information)
                    End If
                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.backgroundWorkerEscanerSinProc_DoWork_TextoBarraEstadoText)
                    ActualizarVentanaMain()
                End If
            End If
            progressBar.Value = 0
            progressBar.Visibility = Windows.Visibility.Collapsed

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            EditorDocIdentidad.MostrarBotones(True)
            BtnMostrarOpciones.IsEnabled = True
            Me.Cursor = Cursors.Arrow
        End Try
        ' Placed after the Try block so that the flag is cleared on every exit, including after
        ' the Catch.
        bEstoyProcesandoDesdeEscaner = False
    End Sub

#End Region

End Class
