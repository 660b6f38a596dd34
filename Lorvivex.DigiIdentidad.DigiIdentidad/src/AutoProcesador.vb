' Decides, for scanned identity documents, whether each one is saved automatically through the
' external processing service, left for the user to validate, or moved to the dubious store, and
' counts the outcomes. The batch overload walks a Procesar's document list and removes each
' handled document, so only those left for manual validation remain. The single-element overload
' returns one enum outcome, which AñadirElementoAResultado folds into a running
' ResultadoAutoProcesar. Both check EstadoAutoprocesar first: when it says not to autoprocess,
' nothing is touched, and AutoProcesarPresentando chooses whether dubious documents stay with the
' user or go to the store. Non-dubious documents can also be queued, depending on the scanner and
' SVED options, to the viewer and SVED helpers passed by reference, and CrearMensajeAutoProcesar
' turns the counts into a localized summary.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Core.ntnTipoDocumento
Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.Localization

Public Class AutoProcesador
    ''' <summary>
    ''' Receives dubious documents and documents whose save failed; one instance per AutoProcesador,
    ''' shared by both overloads.
    ''' </summary>
    Private Property Almacen() As New AlmacenDudosos
    Private Property _foxIdHelper() As New ValidarFoxIdHelper
    ''' <summary>
    ''' Changes the caller's Procesar: handled documents leave DocumentosProcesados and
    ''' DocumentoProcesado is reset. AbrirDNIHelper is replaced by a new helper when the scan and
    ''' viewer options are on, and the caller sees it through ByRef. VerficiarSved is used only if
    ''' the caller supplied one; it is never created here.
    ''' </summary>
    Public Function AutoProcesar(ByVal Procesar As Core.IProcesar, ByRef AbrirDNIHelper As AbrirVisorDNIHelper, ByRef VerficiarSved As ValidarFoxIdHelper) As ResultadoAutoProcesar
        Dim Resultado As New ResultadoAutoProcesar
        With Resultado
            .NumeroDocumentosTotales = Procesar.DocumentosProcesados.Count
            ' With autoprocessing off or an empty list, every document counts as pending user
            ' validation and the list is left untouched.
            If EstadoAutoprocesar.NoAutoProcesar() Or Procesar.DocumentosProcesados.Count = 0 Then
                .SeAutoProceso = False
                .NumeroDocumentosAValidarPorUsuario = Procesar.DocumentosProcesados.Count
                Return Resultado
            End If

            .SeAutoProceso = True
            Dim ListaAutoprocesados As New List(Of IntnDocumentoIdentidad)
            Dim EvaluadorDudosos As New EvaluadorDocumentosDudosos
            ' Passed to every save call and shown in the failure log message.
            Dim RutaGuardado As String = String.Empty
            Dim NtnFactory As New ObmezaDocumentoIdentidadExternalProcessingFactory
            Dim NtnService As IObmezaDocumentoIdentidadExternalProcessing = NtnFactory.GetObmezaDocumentoIdentidadExternalProcessing

            If New EstadoEscanIdentidad().EstaActivado() AndAlso OpcionesGeneral.Default.AbrirVisorDNI Then
                AbrirDNIHelper = New AbrirVisorDNIHelper
            End If

            ' Handled documents are collected in ListaAutoprocesados and removed after the loop,
            ' so the collection being enumerated is not changed mid-loop.
            For Each z As Core.IntnDocumentoIdentidad In Procesar.DocumentosProcesados
                Dim EsDudoso As Boolean = EvaluadorDudosos.EsDudoso(z)

                ' Presenting mode: dubious documents are only counted and stay in the list for the
                ' user; nothing goes to the store.
                If EstadoAutoprocesar.AutoProcesarPresentando = True Then
                    If EsDudoso Then
                        .NumeroDocumentosDudosos += 1
                    Else
                        ' Procedemos a guardar el documento intn
                        If NtnService.GuardarDocumento(z, RutaGuardado) Then
                            .NumeroDocumentosAutoprocesadosConExito += 1
                            ListaAutoprocesados.Add(z)
                        End If
                        If New EstadoEscanIdentidad().EstaActivado() AndAlso OpcionesGeneral.Default.AbrirVisorDNI AndAlso AbrirDNIHelper IsNot Nothing Then
                            ' Only DNI, NIF, NIE and NIFExtranjero numbers are handed to the
                            ' viewer helper.
                            If z.TipoDeDocumento = ntnTipoDocumento.DNI OrElse _
                                   z.TipoDeDocumento = ntnTipoDocumento.NIF OrElse _
                                   z.TipoDeDocumento = ntnTipoDocumento.NIE OrElse _
                                   z.TipoDeDocumento = ntnTipoDocumento.NIFExtranjero Then
                                AbrirDNIHelper.AnnadirDNI(z.NumeroDocumento)
                            End If
                        End If
                        If OpcionesSVED.Default.Activado Then
                            If VerficiarSved IsNot Nothing Then
                                VerficiarSved.AnnadirDNI(z)
                            End If
                        End If
                    End If
                Else
                    ' Non-presenting mode: dubious documents are stored and removed, so the user
                    ' never sees them.
                    If EsDudoso Then
                        .NumeroDocumentosDudosos += 1
                        .NumeroDocumentosmovidosACarpetaDudosos += 1
                        Almacen.Almacenar(z)
                        ListaAutoprocesados.Add(z)
                    Else
                        ' Procedemos a guardar el documento intn
                        If NtnService.GuardarDocumento(z, RutaGuardado) Then
                            .NumeroDocumentosAutoprocesadosConExito += 1
                            ListaAutoprocesados.Add(z)

                            If New EstadoEscanIdentidad().EstaActivado() AndAlso OpcionesGeneral.Default.AbrirVisorDNI AndAlso AbrirDNIHelper IsNot Nothing Then
                                If z.TipoDeDocumento = ntnTipoDocumento.DNI OrElse _
                                       z.TipoDeDocumento = ntnTipoDocumento.NIF OrElse _
                                       z.TipoDeDocumento = ntnTipoDocumento.NIE OrElse _
                                       z.TipoDeDocumento = ntnTipoDocumento.NIFExtranjero Then
                                    AbrirDNIHelper.AnnadirDNI(z.NumeroDocumento)
                                End If
                            End If

                            If OpcionesSVED.Default.Activado Then
                                If VerficiarSved IsNot Nothing Then
                                    VerficiarSved.AnnadirDNI(z)
                                End If
                            End If
                        Else
                            ' A failed save is handled like a dubious document: logged, stored,
                            ' removed, and counted in both dubious counters.
                            SimpleLog.Log("se ha producido un error guardando el archivo " + z.RutaImagenAnverso + ". El archivo se llevará a dudosos: " + RutaGuardado, False)
                            .NumeroDocumentosDudosos += 1
                            .NumeroDocumentosmovidosACarpetaDudosos += 1
                            Almacen.Almacenar(z)
                            ListaAutoprocesados.Add(z)
                        End If
                    End If
                End If
            Next
            ' Procedemos a eliminarlos de documentos procesados
            For Each Doc As Core.IntnDocumentoIdentidad In ListaAutoprocesados
                Procesar.DocumentosProcesados.Remove(Doc)
            Next
            ' Becomes the first remaining document, or Nothing when every document was handled.
            Procesar.DocumentoProcesado = Procesar.DocumentosProcesados.FirstOrDefault
            .NumeroDocumentosAValidarPorUsuario = Procesar.DocumentosProcesados.Count

            Return Resultado
        End With

    End Function

    ''' <summary>
    ''' Returns one outcome for the caller to accumulate with AñadirElementoAResultado. Unlike the
    ''' batch overload, it creates either helper when it is Nothing and hands it back through ByRef.
    ''' </summary>
    Public Function AutoProcesar(ByVal elemento As IntnDocumentoIdentidad, ByRef AbrirDNIHelper As AbrirVisorDNIHelper, ByRef VerficiarSved As ValidarFoxIdHelper) As ResultadoAutoprocesarElemento
        ' Verificamos que esta opción de menú configure el automático
        If EstadoAutoprocesar.NoAutoProcesar() Then
            Return ResultadoAutoprocesarElemento.NoSeAutoProceso
        End If
        SimpleLog.Log(String.Format("Autoprocesando {0}", elemento.RutaImagenAnverso), False)
        Dim EvaluadorDudosos As New EvaluadorDocumentosDudosos
        Dim NtnFactory As New ObmezaDocumentoIdentidadExternalProcessingFactory
        Dim NtnService As IObmezaDocumentoIdentidadExternalProcessing = NtnFactory.GetObmezaDocumentoIdentidadExternalProcessing
        Dim RutaGuardado As String = String.Empty
        Dim ResultadoProcesado As ResultadoAutoprocesarElemento

        Dim EsDudoso As Boolean = EvaluadorDudosos.EsDudoso(elemento)

        ' Presenting mode: a dubious element is reported as AValidarPorUsuario and is not stored.
        If EstadoAutoprocesar.AutoProcesarPresentando = True Then
            If EsDudoso Then
                ResultadoProcesado = ResultadoAutoprocesarElemento.AValidarPorUsuario
            Else
                ' Procedemos a guardar el documento intn
                If NtnService.GuardarDocumento(elemento, RutaGuardado) Then
                    ResultadoProcesado = ResultadoAutoprocesarElemento.AutoprocesadoConExito
                End If
                If New EstadoEscanIdentidad().EstaActivado() AndAlso OpcionesGeneral.Default.AbrirVisorDNI Then
                    ' Buscamos el DNI
                    If AbrirDNIHelper Is Nothing Then
                        AbrirDNIHelper = New AbrirVisorDNIHelper
                    End If
                    If elemento.TipoDeDocumento = ntnTipoDocumento.DNI OrElse _
                           elemento.TipoDeDocumento = ntnTipoDocumento.NIF OrElse _
                           elemento.TipoDeDocumento = ntnTipoDocumento.NIE OrElse _
                           elemento.TipoDeDocumento = ntnTipoDocumento.NIFExtranjero Then
                        AbrirDNIHelper.AnnadirDNI(elemento.NumeroDocumento)
                    End If
                End If
                If OpcionesSVED.Default.Activado Then
                    If VerficiarSved Is Nothing Then
                        VerficiarSved = New ValidarFoxIdHelper
                    End If
                    VerficiarSved.AnnadirDNI(elemento)
                End If
            End If
        Else
            If EsDudoso Then
                Almacen.Almacenar(elemento)
                ResultadoProcesado = ResultadoAutoprocesarElemento.MovidoADudoso
            Else
                ' Procedemos a guardar el documento intn
                If NtnService.GuardarDocumento(elemento, RutaGuardado) Then
                    ResultadoProcesado = ResultadoAutoprocesarElemento.AutoprocesadoConExito
                If New EstadoEscanIdentidad().EstaActivado() AndAlso OpcionesGeneral.Default.AbrirVisorDNI Then
                    ' Buscamos el DNI
                    If AbrirDNIHelper Is Nothing Then
                        AbrirDNIHelper = New AbrirVisorDNIHelper
                    End If
                    If elemento.TipoDeDocumento = ntnTipoDocumento.DNI OrElse _
                           elemento.TipoDeDocumento = ntnTipoDocumento.NIF OrElse _
                           elemento.TipoDeDocumento = ntnTipoDocumento.NIE OrElse _
                           elemento.TipoDeDocumento = ntnTipoDocumento.NIFExtranjero Then
                        AbrirDNIHelper.AnnadirDNI(elemento.NumeroDocumento)
                    End If
                End If
                If OpcionesSVED.Default.Activado Then
                    If VerficiarSved Is Nothing Then
                        VerficiarSved = New ValidarFoxIdHelper
                    End If
                    VerficiarSved.AnnadirDNI(elemento)
                End If
                Else
                    SimpleLog.Log("se ha producido un error guardando el archivo " + elemento.RutaImagenAnverso + ". El archivo se llevará a dudosos: " + RutaGuardado, False)
                    Almacen.Almacenar(elemento)
                    ResultadoProcesado = ResultadoAutoprocesarElemento.MovidoADudoso
                End If
            End If
        End If

        Return ResultadoProcesado
    End Function

    ''' <summary>
    ''' Does nothing when resultado is Nothing. Example: outcomes AutoprocesadoConExito,
    ''' AValidarPorUsuario and MovidoADudoso give total 3, success 1, validate 1, moved 1, dubious
    ''' 2.
    ''' </summary>
    Public Sub AñadirElementoAResultado(ByVal elemento As ResultadoAutoprocesarElemento, ByVal resultado As ResultadoAutoProcesar)
        If Not IsNothing(resultado) Then
            resultado.NumeroDocumentosTotales += 1
            If elemento = ResultadoAutoprocesarElemento.NoSeAutoProceso Then
                resultado.NumeroDocumentosAValidarPorUsuario += 1
            End If
            If elemento = ResultadoAutoprocesarElemento.AutoprocesadoConExito Then
                resultado.NumeroDocumentosAutoprocesadosConExito += 1
            End If
            If elemento = ResultadoAutoprocesarElemento.AValidarPorUsuario Then
                resultado.NumeroDocumentosAValidarPorUsuario += 1
                resultado.NumeroDocumentosDudosos += 1
            End If
            If elemento = ResultadoAutoprocesarElemento.MovidoADudoso Then
                resultado.NumeroDocumentosmovidosACarpetaDudosos += 1
                resultado.NumeroDocumentosDudosos += 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' The success phrase is always present, and the validate and moved phrases are added only when
    ''' their counts exceed zero. For example, success 3, validate 0 and moved 2 yield the success
    ''' text followed by ", " and the moved text. With no As clause, the string is returned as
    ''' Object.
    ''' </summary>
    Public Function CrearMensajeAutoProcesar(ByVal ResultadoAutoProcesar As ResultadoAutoProcesar)

        Dim AutoprocesadosExito As String = LocalizeResources.GetString(ResourceKeys.AutoProcesarExito)
        Dim AutoprocesadosMovidos As String = LocalizeResources.GetString(ResourceKeys.AutoProcesarMovidos)
        Dim AutoprocesadosValidar As String = LocalizeResources.GetString(ResourceKeys.AutoProcesarValidar)

        Dim Texto As String

        Texto = String.Format(AutoprocesadosExito, ResultadoAutoProcesar.NumeroDocumentosAutoprocesadosConExito.ToString())
        If ResultadoAutoProcesar.NumeroDocumentosAValidarPorUsuario > 0 Then
            Texto += ", " + String.Format(AutoprocesadosValidar, ResultadoAutoProcesar.NumeroDocumentosAValidarPorUsuario.ToString())
        End If
        If ResultadoAutoProcesar.NumeroDocumentosmovidosACarpetaDudosos > 0 Then
            Texto += ", " + String.Format(AutoprocesadosMovidos, ResultadoAutoProcesar.NumeroDocumentosmovidosACarpetaDudosos.ToString())
        End If

        Return Texto

    End Function
End Class
