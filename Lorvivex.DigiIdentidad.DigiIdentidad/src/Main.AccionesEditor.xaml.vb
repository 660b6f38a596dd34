' Handles the identity editor's cancel, discard and delete actions, keeps the OCR button label and
' an automatic OCR re-run in step with the chosen document type, and starts batch processing of an
' image folder. These methods share the window's state: DigiIdentidad holds the processed
' documents, ContadorIdentidad indexes the one shown in the editor, and
' bEstoyProcesandoDesdeEscaner and bEstoyProcesandoDesdeCarpeta record where the batch came from.
' When discarding or deleting empties the list while NumArchEscuchados is positive, the next entry
' of directoriosAProcesar (or the default folder) goes to ProcesarCarpetaSolo. Otherwise folder
' mode ends and the optional DNI viewer and SVED steps run, each helper being cleared so it fires
' once.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Interop

Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization

Partial Public Class Main
    Inherits System.Windows.Controls.Ribbon.RibbonWindow

    '*** Pasar al siguiente Documento ***


#Region "Acciones Editor"

    ''' <summary>
    ''' Drops the whole current batch and returns the window to idle. Only a scanner batch asks for
    ''' confirmation first; batches from a file or folder are dropped at once.
    ''' </summary>
    Private Sub EditorDocIdentidad_Cancelar(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        ' MsgBoxStyle.DefaultButton2 makes No the default answer. Answering No keeps the batch and
        ' the editor as they are, re-enabling only the four input buttons.
        If bEstoyProcesandoDesdeEscaner AndAlso MsgBox(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxEstaSeguro) & vbCr & LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxSePerderan), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxCancelar)) = MsgBoxResult.No Then

            btnDarDeAltaSinImagen.IsEnabled = True
            btnObtenerDesdeArchivo.IsEnabled = True
            btnObtenerDesdeCarpeta.IsEnabled = True
            btnObtenerDesdeEscaner.IsEnabled = True
            Return

        End If

        ' From here the batch is discarded. The input buttons are re-enabled the same way in both
        ' branches, so the user can always start a new capture after this handler.
        bEstoyProcesandoDesdeEscaner = False

        btnDarDeAltaSinImagen.IsEnabled = True
        btnObtenerDesdeArchivo.IsEnabled = True
        btnObtenerDesdeCarpeta.IsEnabled = True
        btnObtenerDesdeEscaner.IsEnabled = True

        ' A fresh ntnIdentidad replaces the processed-document list, and the index is reset so the
        ' next batch starts at its first document.
        Me.DigiIdentidad = New ntnIdentidad
        ContadorIdentidad = 0

        ' Both the editor and the viewer's front and back zones are unloaded, so nothing from the
        ' dropped batch stays on screen.
        EditorDocIdentidad.DescargarDocumento()
        VisorDNI.DescargarDocumento(ZonaAreaAnverso, ZonaAreaReverso)

        TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Cancelar_TextoBarraEstado)

        ' Clearing the folder flag and zeroing NumArchEscuchados means no queued folder is resumed
        ' after a cancel; directoriosAProcesar itself is left untouched.
        bEstoyProcesandoDesdeCarpeta = False
        NumArchEscuchados = 0

        PanelImagenInfo.LimpiarInformacionImagen()

        ' The DNI viewer opens only when the scan-status check is active, the option is on and a
        ' helper has been set. Setting the helper to Nothing afterwards stops it from opening
        ' again for the same batch.
        If New EstadoEscanIdentidad().EstaActivado() AndAlso OpcionesGeneral.Default.AbrirVisorDNI AndAlso AbrirDNIHelper IsNot Nothing Then
            AbrirDNIHelper.AbriVisorconDNI()
            AbrirDNIHelper = Nothing
        End If

        ' SVED verification of the collected list follows the same pattern: it runs only if
        ' enabled and a verifier exists, then the reference is dropped.
        If OpcionesSVED.Default.Activado AndAlso VerficiarSved IsNot Nothing Then
            VerficiarSved.ProcesarLista()
            VerficiarSved = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Moves the current document's front and back images into a Descartados subfolder, deletes its
    ''' photo and signature crops, and removes it from the list. It then shows the next document or,
    ''' if the list is empty, continues the folder queue.
    ''' </summary>
    Private Sub EditorDocIdentidad_Descartar(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try

            ' With no processed documents there is nothing at ContadorIdentidad to discard, so the
            ' user is told and nothing changes.
            If Me.DigiIdentidad.Procesar.DocumentosProcesados.Count = 0 Then
                MessageBox.Show(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxElDocumento), LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxDescartar), MessageBoxButton.OK, MessageBoxImage.Asterisk)
                Return
            End If

            ' If no base folder is available the method returns before the editor is unloaded or
            ' any file is touched. The base path is expected to end with a separator, since the
            ' subfolder name is appended directly; for example, "C:\Entrada\" becomes
            ' "C:\Entrada\Descartados\".
            Dim RutaDescartados As String = RutaCarpetasImagenesSinProcesar(True)

            If String.IsNullOrEmpty(RutaDescartados) Then
                Return
            End If

            RutaDescartados &= "Descartados\"

            ' Editor, viewer and image panel are cleared before the files are moved, so the UI no
            ' longer shows the images about to be deleted.
            EditorDocIdentidad.DescargarDocumento()
            VisorDNI.DescargarDocumento(ZonaAreaAnverso, ZonaAreaReverso)

            PanelImagenInfo.LimpiarInformacionImagen()

            If Not System.IO.Directory.Exists(RutaDescartados) Then
                System.IO.Directory.CreateDirectory(RutaDescartados)
            End If

            ' The upper-cased comparison detects a document whose front image already sits in
            ' Descartados. For example, front "c:\entrada\descartados\a.jpg" gives the target
            ' "C:\Entrada\Descartados\a.jpg", which compares equal. Only a message is shown and no
            ' file is moved.
            If (RutaDescartados & System.IO.Path.GetFileName(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenAnverso)).ToUpper() = Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenAnverso.ToUpper() Then

                MessageBox.Show(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxEsteDocumento), LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxDocumentoDescartado), MessageBoxButton.OK, MessageBoxImage.Asterisk)

            Else

                ' Copying with overwrite True and then deleting the source acts as a move that
                ' replaces any same-named file already in Descartados. The back image is moved
                ' only when the document has one, while photo and signature files are deleted
                ' rather than kept.
                FileIO.FileSystem.CopyFile(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenAnverso, RutaDescartados & System.IO.Path.GetFileName(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenAnverso), True)
                System.IO.File.Delete(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenAnverso)

                If Not String.IsNullOrEmpty(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenReverso) Then
                    FileIO.FileSystem.CopyFile(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenReverso, RutaDescartados & System.IO.Path.GetFileName(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenReverso), True)
                    System.IO.File.Delete(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenReverso)
                End If

                If Not String.IsNullOrEmpty(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenFoto) Then
                    System.IO.File.Delete(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenFoto)
                End If

                If Not String.IsNullOrEmpty(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenFirma) Then
                    System.IO.File.Delete(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenFirma)
                End If

            End If

            ' The list was checked non-empty above and has not been shortened since, so the usual
            ' path is the Else branch that removes the current entry.
            If Me.DigiIdentidad.Procesar.DocumentosProcesados.Count = 0 Then

                TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Descartar_TextoBarraEstado)
                ContadorIdentidad = 0
                Me.DigiIdentidad = New ntnIdentidad
                bEstoyProcesandoDesdeEscaner = False

                ' A positive NumArchEscuchados means watched folders are pending. For example,
                ' with directoriosAProcesar = [A, B], folder A starts processing, the list becomes
                ' [B] and NumArchEscuchados becomes 1. With an empty list, the default
                ' unprocessed-images folder is processed once and the count drops to 0.
                If NumArchEscuchados > 0 Then
                    If directoriosAProcesar.Count > 0 Then
                        ProcesarCarpetaSolo(directoriosAProcesar(0))
                        directoriosAProcesar.RemoveAt(0)
                        NumArchEscuchados = directoriosAProcesar.Count
                    Else
                        ProcesarCarpetaSolo("")
                        NumArchEscuchados = 0
                    End If
                Else
                    ' With no pending watched folders the folder batch is over, so the same
                    ' end-of-batch steps as in a cancel run here.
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

                ' Removes the entry at the current index. Decrementing the index leaves it one
                ' before the removed slot: with three documents and index 1, two remain and the
                ' index becomes 0.
                Me.DigiIdentidad.Procesar.DocumentosProcesados.Remove(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad))
                ContadorIdentidad -= 1

                If Me.DigiIdentidad.Procesar.DocumentosProcesados.Count = 0 Then

                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Descartar_TextoBarraEstado2)
                    ContadorIdentidad = 0
                    Me.DigiIdentidad = New ntnIdentidad
                    bEstoyProcesandoDesdeEscaner = False

                    If NumArchEscuchados > 0 Then
                        If directoriosAProcesar.Count > 0 Then
                            ProcesarCarpetaSolo(directoriosAProcesar(0))
                            directoriosAProcesar.RemoveAt(0)
                            NumArchEscuchados = directoriosAProcesar.Count
                        Else
                            ProcesarCarpetaSolo("")
                            NumArchEscuchados = 0
                        End If
                    Else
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

                    ' Documents remain, so DocumentoSiguienteCommand loads one into the editor
                    ' starting from the decremented index.
                    DocumentoSiguienteCommand.Execute(Me)

                End If

            End If

        Catch ex As Exception

            ' Any failure is shown only as its message. Steps already done stay done, such as the
            ' editor being unloaded or files being moved.
            MessageBox.Show(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Follows the same flow as discarding, but deletes all four image files of the current
    ''' document permanently. There is no Descartados copy and no check for an already-discarded
    ''' document.
    ''' </summary>
    Private Sub EditorDocIdentidad_Eliminar(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try

            If Me.DigiIdentidad.Procesar.DocumentosProcesados.Count = 0 Then
                MessageBox.Show(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Eliminar_MsgBoxElDocumento), LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Eliminar_MsgBoxEliminarDocumento), MessageBoxButton.OK, MessageBoxImage.Asterisk)
                Return
            End If

            ' The editor and viewer are unloaded before the image files they display are deleted.
            EditorDocIdentidad.DescargarDocumento()
            VisorDNI.DescargarDocumento(ZonaAreaAnverso, ZonaAreaReverso)

            PanelImagenInfo.LimpiarInformacionImagen()

            ' Each path is deleted only when set. File.Delete does not throw when the file is
            ' already gone, so a partly cleaned document can still be removed.
            If Not String.IsNullOrEmpty(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenAnverso) Then
                System.IO.File.Delete(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenAnverso)
            End If

            If Not String.IsNullOrEmpty(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenReverso) Then
                System.IO.File.Delete(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenReverso)
            End If

            If Not String.IsNullOrEmpty(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenFoto) Then
                System.IO.File.Delete(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenFoto)
            End If

            If Not String.IsNullOrEmpty(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenFirma) Then
                System.IO.File.Delete(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad).RutaImagenFirma)
            End If

            ' The count is unchanged since the guard at the top, so this normally falls through to
            ' the Else branch.
            If Me.DigiIdentidad.Procesar.DocumentosProcesados.Count = 0 Then

                TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Eliminar_TextoBarraEstado)
                ContadorIdentidad = 0
                Me.DigiIdentidad = New ntnIdentidad
                bEstoyProcesandoDesdeEscaner = False

                ' Continues the watched-folder queue exactly as discarding does: it takes the head
                ' of directoriosAProcesar, or the default folder when the queue is empty.
                If NumArchEscuchados > 0 Then
                    If directoriosAProcesar.Count > 0 Then
                        ProcesarCarpetaSolo(directoriosAProcesar(0))
                        directoriosAProcesar.RemoveAt(0)
                        NumArchEscuchados = directoriosAProcesar.Count
                    Else
                        ProcesarCarpetaSolo("")
                        NumArchEscuchados = 0
                    End If
                Else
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

                ' Removes the entry and steps the index back one, so the following navigation
                ' starts from the slot before the removed document.
                Me.DigiIdentidad.Procesar.DocumentosProcesados.Remove(Me.DigiIdentidad.Procesar.DocumentosProcesados(ContadorIdentidad))
                ContadorIdentidad -= 1

                If Me.DigiIdentidad.Procesar.DocumentosProcesados.Count = 0 Then

                    TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_Eliminar_TextoBarraEstado2)
                    ContadorIdentidad = 0
                    Me.DigiIdentidad = New ntnIdentidad
                    bEstoyProcesandoDesdeEscaner = False

                    If NumArchEscuchados > 0 Then
                        If directoriosAProcesar.Count > 0 Then
                            ProcesarCarpetaSolo(directoriosAProcesar(0))
                            directoriosAProcesar.RemoveAt(0)
                            NumArchEscuchados = directoriosAProcesar.Count
                        Else
                            ProcesarCarpetaSolo("")
                            NumArchEscuchados = 0
                        End If
                    Else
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

                    ' Documents remain, so the next one is loaded through
                    ' DocumentoSiguienteCommand.
                    DocumentoSiguienteCommand.Execute(Me)

                End If

            End If

        Catch ex As Exception

            ' Errors are reported by message only. Files already deleted are not restored.
            MessageBox.Show(ex.Message)

        End Try

    End Sub

#End Region


#Region " Barra de Estado "


    ''' <summary>
    ''' Sets the same label on both OCR buttons from the document type. When no type is passed, the
    ''' enum's default value is used and falls to the generic OCR label unless that value is Cheque
    ''' or lies in the C5 range.
    ''' </summary>
    Friend Sub EstablecerLabelBotonOCR(Optional pTipoDoc As ntnTipoDocumento = Nothing)

        ' The C5 check is an inclusive range over the enum's numeric values, so any member
        ' declared between C5_3 and C5_6 also gets the code label.
        If pTipoDoc = ntnTipoDocumento.Cheque Then

            BtnHacerOCR.Label = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCheque)
            BtnHacerOCR2.Label = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCheque)

        ElseIf pTipoDoc >= ntnTipoDocumento.C5_3 And pTipoDoc <= ntnTipoDocumento.C5_6 Then

            ' Document types in the C5_3 to C5_6 range get the code-reading label.
            BtnHacerOCR.Label = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCodigo)
            BtnHacerOCR2.Label = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCodigo)

        Else

            ' Every other type, including Seguro_Salud, gets the generic OCR label.
            BtnHacerOCR.Label = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCROcr)
            BtnHacerOCR2.Label = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCROcr)

        End If


    End Sub

    ''' <summary>
    ''' Runs when the editor's document type changes. It updates the OCR button label and, if OCR is
    ''' currently possible, offers to re-run it for the new type.
    ''' </summary>
    Private Sub EditorDocIdentidad_CambioDeDocumento(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        EstablecerLabelBotonOCR(Me.EditorDocIdentidad.ObtenerDocumento.TipoDeDocumento)

        ' A disabled OCR button means only the label changes and no prompt appears.
        If BtnHacerOCR.IsEnabled Then

            ' The health-insurance type has its own question text and caption.
            If Me.EditorDocIdentidad.ObtenerDocumento.TipoDeDocumento = ntnTipoDocumento.Seguro_Salud Then

                If MessageBox.Show(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_MsgBoxHacambiado1), LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_MsgBoxHacambiado2), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then
                    Exit Sub
                End If

            Else

                ' The other types choose their question from the same three groups used for the
                ' button label: cheque, C5 range, or generic OCR.
                Dim Titulo As String = String.Empty

                If Me.EditorDocIdentidad.ObtenerDocumento.TipoDeDocumento = ntnTipoDocumento.Cheque Then
                    Titulo = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str1)
                ElseIf Me.EditorDocIdentidad.ObtenerDocumento.TipoDeDocumento >= ntnTipoDocumento.C5_3 And Me.EditorDocIdentidad.ObtenerDocumento.TipoDeDocumento <= ntnTipoDocumento.C5_6 Then
                    Titulo = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str2)
                Else
                    Titulo = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str3)
                End If

                ' Yes is the default button. Answering No keeps the document and its data as they
                ' are, without running OCR.
                If MessageBox.Show(Titulo, LocalizeResources.GetString(ResourceKeys.MainCodeBehind_EditorDocIdentidad_MsgBoxTipo), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then
                    Exit Sub
                End If

            End If

            Me.Cursor = Cursors.Wait
            Mouse.OverrideCursor = Cursors.Wait

            ' The handler is unhooked while OCRCommand runs, so any type change raised during OCR
            ' cannot re-enter this method and prompt again.
            RemoveHandler EditorDocIdentidad.CambioDeDocumento, AddressOf EditorDocIdentidad_CambioDeDocumento

            OCRCommand.Execute(Me)

            AddHandler EditorDocIdentidad.CambioDeDocumento, AddressOf EditorDocIdentidad_CambioDeDocumento

            ' The wait cursor and global override are cleared only after OCR returns, since
            ' OCRCommand runs synchronously here.
            Me.Cursor = Cursors.Arrow
            Mouse.OverrideCursor = Nothing

        End If

    End Sub

#End Region


    ''' <summary>
    ''' This variant calls ProcesarDesdeCarpeta directly on the calling thread instead of
    ''' through RunWorkerAsync, so the batch finishes before the cursor, options button and
    ''' editor buttons are set to their idle state.
    ''' </summary>
    Friend Sub ProcesarCarpetaSolo_fileWatcher(ByVal strRuta As String)
        ' An empty path falls back to the default unprocessed-images folder. If that is also empty
        ' the method returns before any state changes.
        Try

            If strRuta = "" Then
                strRuta = RutaCarpetasImagenesSinProcesar(True)
            End If


            If String.IsNullOrEmpty(strRuta) Then
                Return
            End If

            ' Folder processing replaces any scanner batch, and a document open in the editor is
            ' closed before the new batch is built.
            bEstoyProcesandoDesdeEscaner = False

            If Me.DocumentoAbierto = 1 Then
                Me.CerrarDocumento()
            End If


            btnCancelarProcesando.Visibility = System.Windows.Visibility.Visible
            progressBar.Visibility = System.Windows.Visibility.Visible

            TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_ProcesarCarpetaSolo_TextoBarraEstado)


            ' A new ntnIdentidad discards previous results. Its processor is then configured from
            ' the output and scanning options before ProcesarDesdeCarpeta runs.
            Me.DigiIdentidad = New ntnIdentidad
            Me.DigiIdentidad.Procesar.ProcesarRutaCarpetaOriginales = strRuta

            Me.DigiIdentidad.Procesar.ObtenerFoto = OpcionesFormatoSalida.Default.ObtenerFoto
            Me.DigiIdentidad.Procesar.ObtenerFirma = OpcionesFormatoSalida.Default.ObtenerFirma

            Dim asignarPropiedades As New AsignarPropiedadesProcesar
            asignarPropiedades.AsignarPropiedades_ZonaImagenAnverso(Me)
            asignarPropiedades.AsignarPropiedades_ZonaImagenReverso(Me)

            Me.DigiIdentidad.Procesar.EscanerOrigenPapel = OpcionesDigitalizacion.Default.OrigenPapel
            Me.DigiIdentidad.Procesar.EscanerObtenerSoloUnaCara = OpcionesDigitalizacion.Default.DigitalizacionUnaCara

            ' Front-only capture is forced only when a photo or signature crop is wanted and
            ' single-sided scanning is selected. Otherwise EscanerObtenerSoloUnaCaraAnverso keeps
            ' whatever value the new processor starts with.
            If OpcionesFormatoSalida.Default.ObtenerFoto OrElse OpcionesFormatoSalida.Default.ObtenerFirma Then
                If OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
                    Me.DigiIdentidad.Procesar.EscanerObtenerSoloUnaCaraAnverso = True
                End If
            End If

            Me.DigiIdentidad.Procesar.EscanerObtenerVariosDocumentos = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentos
            Me.DigiIdentidad.Procesar.EscanerObtenerVariosDocumentosCalidad = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentosCalidad
            ' The window's background worker is handed to the processor even though
            ' ProcesarDesdeCarpeta is called directly below.
            Me.DigiIdentidad.Procesar.sBackgroundWorker = backgroundWorker
            Me.DigiIdentidad.Procesar.ProcesarTipoDocEspecifico = Me.LeerTipoDocEspecifico

            ' The document index is reset so the editor starts from the first result of the new
            ' batch.
            ContadorIdentidad = 0
            Me.DigiIdentidad.Procesar.ProcesarDesdeCarpeta()

            Me.Cursor = Cursors.Arrow
            BtnMostrarOpciones.IsEnabled = True

            EditorDocIdentidad.MostrarBotones(True)

        Catch ex As Exception

            ' On error the message is shown and the options button and editor buttons are
            ' re-enabled, the same idle state as after a normal finish.
            MsgBox(ex.Message)

            Me.Cursor = Cursors.Arrow
            BtnMostrarOpciones.IsEnabled = True

            EditorDocIdentidad.MostrarBotones(True)

        End Try


    End Sub

    ''' <summary>Procesa en segundo plano la carpeta indicada o, si no se indica, la carpeta de imágenes sin procesar</summary>
    ''' <param name="strRuta">Carpeta a procesar</param>
    ''' <remarks></remarks>
    Friend Sub ProcesarCarpetaSolo(ByVal strRuta As String)
        Try

            ' Empty input means the default unprocessed-images folder. A missing folder ends the
            ' call with no UI change.
            If strRuta = "" Then
                strRuta = RutaCarpetasImagenesSinProcesar(True)
            End If


            If String.IsNullOrEmpty(strRuta) Then
                Return
            End If

            ' Any scanner batch is abandoned and an open document is closed before the folder
            ' batch replaces DigiIdentidad.
            bEstoyProcesandoDesdeEscaner = False

            If Me.DocumentoAbierto = 1 Then
                Me.CerrarDocumento()
            End If


            btnCancelarProcesando.Visibility = System.Windows.Visibility.Visible
            progressBar.Visibility = System.Windows.Visibility.Visible

            TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.MainCodeBehind_ProcesarCarpetaSolo_TextoBarraEstado)


            ' The processor is configured the same way as in ProcesarCarpetaSolo_fileWatcher,
            ' including the front-only rule for photo or signature capture.
            Me.DigiIdentidad = New ntnIdentidad
            Me.DigiIdentidad.Procesar.ProcesarRutaCarpetaOriginales = strRuta

            Me.DigiIdentidad.Procesar.ObtenerFoto = OpcionesFormatoSalida.Default.ObtenerFoto
            Me.DigiIdentidad.Procesar.ObtenerFirma = OpcionesFormatoSalida.Default.ObtenerFirma

            Dim asignarPropiedades As New AsignarPropiedadesProcesar
            asignarPropiedades.AsignarPropiedades_ZonaImagenAnverso(Me)
            asignarPropiedades.AsignarPropiedades_ZonaImagenReverso(Me)

            Me.DigiIdentidad.Procesar.EscanerOrigenPapel = OpcionesDigitalizacion.Default.OrigenPapel
            Me.DigiIdentidad.Procesar.EscanerObtenerSoloUnaCara = OpcionesDigitalizacion.Default.DigitalizacionUnaCara

            If OpcionesFormatoSalida.Default.ObtenerFoto OrElse OpcionesFormatoSalida.Default.ObtenerFirma Then
                If OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
                    Me.DigiIdentidad.Procesar.EscanerObtenerSoloUnaCaraAnverso = True
                End If
            End If

            Me.DigiIdentidad.Procesar.EscanerObtenerVariosDocumentos = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentos
            Me.DigiIdentidad.Procesar.EscanerObtenerVariosDocumentosCalidad = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentosCalidad
            Me.DigiIdentidad.Procesar.sBackgroundWorker = backgroundWorker
            Me.DigiIdentidad.Procesar.ProcesarTipoDocEspecifico = Me.LeerTipoDocEspecifico

            ContadorIdentidad = 0

            ' Wait cursor, disabled options button and hidden editor buttons stop user changes
            ' while the worker runs. This method restores them only in the Catch.
            Me.Cursor = Cursors.Wait
            BtnMostrarOpciones.IsEnabled = False

            EditorDocIdentidad.MostrarBotones(False)

            ' The configured ntnIdentidad is passed as the worker argument. If the worker is still
            ' busy, RunWorkerAsync throws InvalidOperationException, and the Catch restores the
            ' idle UI.
            backgroundWorker.RunWorkerAsync(Me.DigiIdentidad)

        Catch ex As Exception

            ' Setup or start-up failures are shown by message, and the idle cursor and buttons are
            ' restored so the window stays usable.
            MsgBox(ex.Message)

            Me.Cursor = Cursors.Arrow
            BtnMostrarOpciones.IsEnabled = True

            EditorDocIdentidad.MostrarBotones(True)

        End Try


    End Sub
End Class
