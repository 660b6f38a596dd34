' Reads identity documents and similar papers from four sources: a scanner (TWAIN, or the separate
' digitizer used when the scanner name contains SCANSNAP), a folder of JPEG files, a single file
' pair, or a pair of streams. Each public entry point first checks the shared licence state. It
' then copies the instance's option properties into module-level globals of ModProcesarDocumentos
' and ModComponenteGdPicture, because the reading code reads its settings from there. It then
' loads the images, classifies the document by physical size in centimetres, rotates and re-saves
' faces where needed, and hands the image IDs to ModProcesarDocumentos.ProcesarArchivo. Results
' pile up in DocumentosProcesados, and DocumentoProcesado serves as both input and output.
Imports GdPicture9
Imports Lorvivex.DigiIdentidad.Core.ExtensionesGenericasBranolio
Imports Lorvivex.DigiIdentidad.Core.Configuracion

Imports Lorvivex.Services.ScanSnap.Data
Imports Lorvivex.Services.ScanSnap.Data.Entities
Imports Lorvivex.Services.ScanSnap.Services
Imports Lorvivex.DigiIdentidad.Core.ModComponenteGdPicture
Imports Lorvivex.DigiIdentidad.Core.ModProcesarDocumentos

Imports System.Drawing.Rectangle
Imports Lorvivex.DigiIdentidad.Core.ImagenUtil

Imports Lorvivex.DigiIdentidad.CodigosBarras.Lectura
Imports Lorvivex.DigiIdentidad.Core.ModDetectarTipoDocumento
Imports System.IO
Imports System.ComponentModel
Imports Lorvivex.ImageUtilities.Configuracion.Settings
Imports System.Runtime.InteropServices
Imports Lorvivex.ImageUtilities.Interfaces

''' <summary>
''' The fixed GUID gives COM clients a stable class identifier; changing it makes existing COM
''' registrations point at a class that no longer matches.
''' </summary>
<Guid("7C741E84-D8DE-45E7-BEB3-839A8BDB96C4")>
Public Class Procesar
    Implements IProcesar

    Public Shared errorCadena As String = ""

#Region "Propiedades Interfaz IProcesar"
    ''' <summary>
    ''' The front and back zones are copied into glAsignarZonaimagen_Anverso and
    ''' glAsignarZonaimagen_Reverso at the start of every scanner, folder, file, stream and re-read
    ''' call, so a change takes effect on the next call.
    ''' </summary>
    Public Property AsignarZonaImagen_Anverso As New ZonaImagen Implements IProcesar.AsignarZonaimagen_Anverso
    Public Property AsignarZonaImagen_Reverso As New ZonaImagen Implements IProcesar.AsignarZonaimagen_Reverso
    Public Property HandlerVentana As IntPtr = IntPtr.Zero Implements IProcesar.HandlerVentana

    ''' <summary>
    ''' Passed to obmezaTwainIdentidad.ePaperSuply before a TWAIN scan. The path used when the
    ''' scanner name contains SCANSNAP does not read it.
    ''' </summary>
    Public Property EscanerOrigenPapel As eEscanerOrigenPapel = eEscanerOrigenPapel.Automatico Implements IProcesar.EscanerOrigenPapel

    ''' <summary>
    ''' This flag and the next one are only passed through, as the last two arguments of
    ''' EscanearTwain, in ProcesarDesdeEscaner and EscanearDi.
    ''' </summary>
    Public Property EscanerOrigenCamaPlanaManualCrearArchivoEsperaReverso As Boolean = False Implements IProcesar.EscanerOrigenCamaPlanaManualCrearArchivoEsperaReverso
    Public Property EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso As Boolean = False Implements IProcesar.EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso

    ''' <summary>
    ''' Copied to ModProcesarDocumentos.ProcesarUnaSolaCara. In ProcesarElemento a true value reads
    ''' only the front image and returns before any back image is looked at.
    ''' </summary>
    Public Property EscanerObtenerSoloUnaCara As Boolean = False Implements IProcesar.EscanerObtenerSoloUnaCara
    Public Property EscanerObtenerSoloUnaCaraAnverso As Boolean = False Implements IProcesar.EscanerObtenerSoloUnaCaraAnverso

    Public Property EscanerObtenerVariosDocumentos As Boolean = False Implements IProcesar.EscanerObtenerVariosDocumentos
    ''' <summary>
    ''' Copied to glObtenerVariosDocumentosCalidad in every entry point that sets the multi-document
    ''' flag; 0 is the default handed on when the caller sets nothing.
    ''' </summary>
    Public Property EscanerObtenerVariosDocumentosCalidad As Integer = 0 Implements IProcesar.EscanerObtenerVariosDocumentosCalidad
    ''' <summary>
    ''' Only ProcesarDesdeEscaner copies this to glIntercalarVariosDocumentos; the folder, file and
    ''' stream paths leave the global as the last scanner call set it.
    ''' </summary>
    Public Property EscanerIntercalarVariosDocumentos As Boolean = False Implements IProcesar.EscanerIntercalarVariosDocumentos

    Public Property EscanerMostrarVentanaProgreso As Boolean = True Implements IProcesar.EscanerMostrarVentanaProgreso
    ''' <summary>
    ''' Sent to EscanearTwain as the number of documents to digitize; the path used when the scanner
    ''' name contains SCANSNAP ignores it.
    ''' </summary>
    Public Property EscanerNumeroDocumentosAProcesar As Integer = 1 Implements IProcesar.EscanerNumeroDocumentosAProcesar
    Public Property EscanerMostrarVentanaConfiguracion As Boolean Implements IProcesar.EscanerMostrarVentanaConfiguracion
    Public Property EscanerRetardoCamaPlana As Integer = 0 Implements IProcesar.EscanerRetardoCamaPlana
    ''' <summary>
    ''' Given to both the TWAIN object (RecortePorTamaño) and the digitizer used when the scanner
    ''' name contains SCANSNAP, so both scan paths honour it.
    ''' </summary>
    Public Property EscanerRecortePorTamano As Boolean = False Implements IProcesar.EscanerRecortePorTamano
    Public Property EscanerColorImagen As EnumColorImagen = EnumColorImagen.Color Implements IProcesar.EscanerColorImagen

    ''' <summary>
    ''' Processing calls append here and none of them clears it, so reusing one instance keeps
    ''' earlier results. DocumentoProcesado = FirstOrDefault then returns the oldest entry, not the
    ''' newest.
    ''' </summary>
    Public Property DocumentosProcesados As New List(Of IntnDocumentoIdentidad) Implements IProcesar.DocumentosProcesados
    ''' <summary>
    ''' The getter hands out a new array on each call, so changing that array does not change the
    ''' list. The setter empties the list and copies the given items in; passing Nothing makes the
    ''' For Each throw.
    ''' </summary>
    Public Property ArrayDocumentosProcesados As IntnDocumentoIdentidad() Implements IProcesar.ArrayDocumentosProcesados
        Get
            Return DocumentosProcesados.ToArray
        End Get
        Set(value As IntnDocumentoIdentidad())
            DocumentosProcesados.Clear()

            For Each Documento As IntnDocumentoIdentidad In value
                DocumentosProcesados.Add(Documento)
            Next
        End Set
    End Property
    Public Property DocumentoProcesado As IntnDocumentoIdentidad Implements IProcesar.DocumentoProcesado

    ''' <summary>
    ''' Desconocido leaves the type to size, barcode and pattern detection. Any other value is
    ''' copied to glObtenerTipoDocEspecifico and forces that type on the document.
    ''' </summary>
    Public Property ProcesarTipoDocEspecifico As obmezaTipoDocumento = obmezaTipoDocumento.Desconocido Implements IProcesar.ProcesarTipoDocEspecifico
    Public Property ObtenerFoto As Boolean = False Implements IProcesar.ObtenerFoto
    Public Property ObtenerFirma As Boolean = False Implements IProcesar.ObtenerFirma

    ''' <summary>
    ''' Optional for scanner calls, where empty means "" is passed as the target folder.
    ''' ProcesarDesdeCarpeta requires it. When it is set it must be an existing directory, or
    ''' ErrorRutas is returned.
    ''' </summary>
    Public Property ProcesarRutaCarpetaOriginales As String = "" Implements IProcesar.ProcesarRutaCarpetaOriginales

    Public Event ElementoProcesado(Documento As IntnDocumentoIdentidad) Implements IProcesar.ElementoProcesado
    Public Event ProcesoCompletado(value As IResultado) Implements IProcesar.ProcesoCompletado
    Public Event ProcesoIniciado(value As Integer) Implements IProcesar.ProcesoIniciado

    ''' <summary>
    ''' Hidden from COM because BackgroundWorker is a .NET-only type. When set, progress is reported
    ''' only if WorkerReportsProgress is true; Nothing is accepted and turns progress off.
    ''' </summary>
    <ComVisibleAttribute(False)>
    Public Property sBackgroundWorker As BackgroundWorker Implements IProcesar.sBackgroundWorker

    Public Property ObtenerSoloDatos As Boolean = False Implements IProcesar.ObtenerSoloDatos
    Public Property LeerSoloICAO As Boolean = False Implements IProcesar.LeerSoloICAO

    ''' <summary>
    ''' Every entry point that checks it returns LicenseProblem when the licence lacks the receipt
    ''' feature. When allowed, ProcesarElemento hands the front image to ProcesadorDeAcusesRecibo
    ''' together with AcuseDeReciboID.
    ''' </summary>
    Public Property LeerAcuseDeRecibo As Boolean = False Implements IProcesar.LeerAcuseDeRecibo
    Public Property AcuseDeReciboID As String = String.Empty Implements IProcesar.AcuseDeReciboID

#End Region


    Public Property ObtenerNumeroSoporteconConfianza As Boolean = False Implements IProcesar.ObtenerNumeroSoporteconConfianza
    Public Property ObtenerSoloNumeroDocumento As Boolean = False Implements IProcesar.ObtenerSoloNumeroDocumento

    Public Property ProcesarA4Fotocopia As Boolean = False Implements IProcesar.ProcesarA4Fotocopia

    Public Property AlProcesarDetectarTipoDocumentNoLeerDoc As Boolean = False Implements IProcesar.AlProcesarDetectarTipoDocumentNoLeerDoc


    ''' <summary>
    ''' Copied to glProcesarArchivosdeMovil in the scanner, folder, file, stream and re-read paths.
    ''' </summary>
    Public Property ImagenesObtenidasCamara As Boolean = False Implements IProcesar.ImagenesObtenidasCamara

#Region "Metodos Interfaz IProcesar"

    ''' <summary>
    ''' The BRANOLIO client host gets its licence from LicenciaBranolio.dll beside the executable, and
    ''' does not use ControlLicencias. In that branch the module events are never relayed, so
    ''' ElementoProcesado, ProcesoCompletado and ProcesoIniciado do not fire for that host.
    ''' </summary>
    Public Sub New()
        If My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente" Then
            ' Both the instance property and the module global are set. The global matters for
            ' code that reads it before the first processing call copies the property over it.
            ObtenerNumeroSoporteconConfianza = True
            glObtenerNumeroSoporteconConfianza = True

            Dim licenciaPath = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "LicenciaBranolio.dll")

            If System.IO.File.Exists(licenciaPath) Then
                Try
                    ' LoadFile loads the assembly from that exact path. CreateInstance ignores
                    ' case for the type name and passes one constructor argument, an Action(Of
                    ' String) that sends the licence code's messages to SimpleLog.
                    Dim ass As Reflection.Assembly = System.Reflection.Assembly.LoadFile(licenciaPath)
                    Dim obj = ass.CreateInstance("LicenciaBranolio.Licencia", True, Reflection.BindingFlags.Default, Nothing, {CType(Sub(msg As String)
                                                                                                                                   SimpleLog.Log(msg)
                                                                                                                               End Sub, Action(Of String))}, Nothing, Nothing)
                    ' PuedoEjecutarme is found and called by reflection, and its returned object
                    ' is stored straight into the shared permission flag. If the file is absent,
                    ' PermisoEjecutar keeps whatever value it already had.
                    EstadoLicencia.PermisoEjecutar = obj.GetType.GetMethod("PuedoEjecutarme").Invoke(obj, {})
                Catch ex As Exception
                    ' Any load, creation or call failure is only logged, so the permission flag
                    ' stays unchanged and later calls are gated by its earlier value.
                    SimpleLog.Log(ex.Message, True)
                End Try
            End If

        Else

            ' EstadoLicencia is shared, so once one instance has obtained permission, later
            ' instances skip the licence request.
            If Not EstadoLicencia.PermisoEjecutar Then
                Dim lic = New ControlLicencias()
                lic.SolicitudEjecución()
            End If

            ' The module events are shared, so every instance built on this path adds its own
            ' handlers and then re-raises every module event, including those caused by another
            ' instance's processing. The handlers also keep each instance reachable from the
            ' module.
            AddHandler ModProcesarDocumentos.ElementoProcesado, AddressOf relanzarEvento
            AddHandler ModProcesarDocumentos.ProcesoCompletado, AddressOf relanzarEventofinal
            AddHandler ModProcesarDocumentos.ProcesoIniciado, AddressOf relanzarEventoInicial
        End If
    End Sub



    ''' <summary>
    ''' Re-raises the module's per-document event as this instance's ElementoProcesado so COM and
    ''' .NET clients can handle it on the object they hold.
    ''' </summary>
    Private Sub relanzarEvento(Documento As IntnDocumentoIdentidad)
        RaiseEvent ElementoProcesado(Documento)

    End Sub

    ''' <summary>
    ''' Forwards the module's end-of-run result as ProcesoCompletado.
    ''' </summary>
    Private Sub relanzarEventofinal(value As IResultado)
        RaiseEvent ProcesoCompletado(value)
    End Sub

    ''' <summary>
    ''' Forwards the module's start notification, with its integer argument unchanged, as
    ''' ProcesoIniciado.
    ''' </summary>
    Private Sub relanzarEventoInicial(value As Integer)
        RaiseEvent ProcesoIniciado(value)

    End Sub

    ''' <summary>
    ''' Scans, then reads what was scanned. The licence checks come first, then the globals are
    ''' copied, then the target folder is checked. Scanners whose name contains SCANSNAP write files
    ''' that are read back from the folder; any other scanner returns images in memory. The result
    ''' code starts as General so that any path that assigns nothing reports a generic failure.
    ''' </summary>
    Public Function ProcesarDesdeEscaner() As IResultado Implements IProcesar.ProcesarDesdeEscaner
        SimpleLog.Log("He entrado a Procesar desde escaner")

        SimpleLog.Log($"Estado licencia -> Permiso para ejecutar {EstadoLicencia.PermisoEjecutar}")

        ' Without permission the licence state supplies both the code and the text returned to the
        ' integrator, and nothing else runs.
        If Not EstadoLicencia.PermisoEjecutar Then Return New Resultado() With {.Codigo = EstadoLicencia.CodigoParaIntegrador, .Texto = EstadoLicencia.TextoParaIntegrador}
        If LeerAcuseDeRecibo And Not EstadoLicencia.LicenciaAdmiteAcusesRecibo Then
            Return New Resultado() With {
                .Codigo = EResultado.LicenseProblem,
                .Texto = "No dispone de licencia para Acuses de recibo"
    }

        End If

        Dim escanerNombre As String = ""

        ' The TWAIN helper is bound to HandlerVentana at construction; its paper, delay, crop,
        ' colour and worker settings are filled in further down, before EscanearTwain is called.
        Dim ntTwainIdent As New obmezaTwainIdentidad(HandlerVentana)
        Dim Documento As New obmezaDocumentoIdentidad

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.General

        ' Receives the IDs of the images the TWAIN scan identified. A 0 in slot 0 after a
        ' successful scan means nothing usable came back.
        Dim ImagenesIdentificadasToArray() As Integer
        Dim CarpetaImagenesEscaneadas As String = ""


        Try
            ' These globals must be written before scanning because ProcesarCarpeta,
            ' ProcesarMemoriaDesdeEscaner and ProcesarArchivo read their options from the module,
            ' not from parameters. Leaving one out would carry over the value from an earlier
            ' call.
            ModProcesarDocumentos.glAsignarZonaimagen_Anverso = AsignarZonaImagen_Anverso
            ModProcesarDocumentos.glAsignarZonaimagen_Reverso = AsignarZonaImagen_Reverso
            ModProcesarDocumentos.ProcesarUnaSolaCara = EscanerObtenerSoloUnaCara
            ModProcesarDocumentos.glProcesarUnaSolaCaraAnverso = EscanerObtenerSoloUnaCaraAnverso
            ModProcesarDocumentos.glObtenerVariosDocumentos = EscanerObtenerVariosDocumentos
            ModProcesarDocumentos.glIntercalarVariosDocumentos = EscanerIntercalarVariosDocumentos
            If Not IsNothing(EscanerObtenerVariosDocumentosCalidad) Then
                ModProcesarDocumentos.glObtenerVariosDocumentosCalidad = EscanerObtenerVariosDocumentosCalidad
            End If

            ModProcesarDocumentos.glMostrarVentanaProgresoEscaner = EscanerMostrarVentanaProgreso
            ModProcesarDocumentos.glObtenerTipoDocEspecifico = ProcesarTipoDocEspecifico
            ModProcesarDocumentos.glProcesarArchivosdeMovil = ImagenesObtenidasCamara
            ModProcesarDocumentos.glObtenerFoto = ObtenerFoto
            ModProcesarDocumentos.glObtenerFirma = ObtenerFirma
            ModProcesarDocumentos.glObtenerSoloDatos = ObtenerSoloDatos

            ModProcesarDocumentos.glProcesarSoloDetectarTipoDoc = AlProcesarDetectarTipoDocumentNoLeerDoc

            ModProcesarDocumentos.glLeerSoloICAO = LeerSoloICAO
            ' False marks a fresh read; ReLeerDatos_DocumentoProcesado sets it to True for a
            ' re-read of an existing document.
            ModProcesarDocumentos.glRehaciendoOCR = False

            ModProcesarDocumentos.glObtenerNumeroSoporteconConfianza = ObtenerNumeroSoporteconConfianza
            ModProcesarDocumentos.glObtenerObtenerSoloNumeroDocumento = ObtenerSoloNumeroDocumento

            ModProcesarDocumentos.glProcesarA4Fotocopia = ProcesarA4Fotocopia


#Region "Escaneando con aplicaci¢n de TWAIN"

            ' An empty path is passed on as "" to both scanner paths, so where the files land is
            ' up to the scanner code.
            If String.IsNullOrEmpty(ProcesarRutaCarpetaOriginales) = True Then
                CarpetaImagenesEscaneadas = ""
            Else
                ' A path that does not exist stops the call with ErrorRutas before the scanner is
                ' touched.
                If FileIO.FileSystem.DirectoryExists(ProcesarRutaCarpetaOriginales) = False Then
                    Resultado.Codigo = EResultado.ErrorRutas
                    Resultado.Texto = "No se tiene acceso a la carpeta indicada en la propiedad ProcesarRutaCarpetaOrigen = " & ProcesarRutaCarpetaOriginales
                    Return Resultado
                End If
                CarpetaImagenesEscaneadas = ProcesarRutaCarpetaOriginales
            End If

            ' Sized to one element so slot 0 can be read at the check below even when the scan
            ' fills nothing.
            ReDim ImagenesIdentificadasToArray(0)

            ntTwainIdent.ePaperSuply = EscanerOrigenPapel
            ntTwainIdent.RetardoCamaPlana = EscanerRetardoCamaPlana
            ntTwainIdent.RecortePorTamaño = EscanerRecortePorTamano
            ntTwainIdent.ColorImagen = EscanerColorImagen

            ntTwainIdent.m_BackGroundWorker = sBackgroundWorker

            ' Upper-casing makes the Contains test match the name in any letter case; for example
            ' "ScanSnap iX" becomes "SCANSNAP IX" and takes the SCANSNAP branch.
            escanerNombre = GetEscanerNombre().ToUpper()

            If escanerNombre.Contains("SCANSNAP") Then

                If Not sBackgroundWorker Is Nothing AndAlso sBackgroundWorker.WorkerReportsProgress Then
                    ' The progress values 1, 4 and 200 are only reported from this branch. The
                    ' same 200 is also passed to ProcesarCarpeta as its last argument.
                    sBackgroundWorker.ReportProgress(1)
                End If


                Dim DigitalizarScanSnap As New ScanSnapDigitalizar

                If Not sBackgroundWorker Is Nothing AndAlso sBackgroundWorker.WorkerReportsProgress Then
                    sBackgroundWorker.ReportProgress(4)
                End If

                DigitalizarScanSnap.RecortePorTamaño = EscanerRecortePorTamano
                ' The digitizer's own result replaces the General default; only Correcto goes on
                ' to reading, and any other code is returned as it stands.
                Resultado = DigitalizarScanSnap.DigitalizarScanSnap(CarpetaImagenesEscaneadas)

                If Resultado.Codigo = EResultado.Correcto Then

                    If Not sBackgroundWorker Is Nothing AndAlso sBackgroundWorker.WorkerReportsProgress Then
                        sBackgroundWorker.ReportProgress(200)
                    End If

                    ' Every *.jpg in the folder is read, not only the files this scan produced, so
                    ' a folder that already holds JPEGs adds those documents too.
                    Resultado = ModProcesarDocumentos.ProcesarCarpeta(DocumentosProcesados, CarpetaImagenesEscaneadas, "*.jpg", sBackgroundWorker, 200)

                    DocumentoProcesado = DocumentosProcesados.FirstOrDefault

                End If
            Else
                'MANDO EL OBJETO GLOBAL DE LA dll PARA QUE LE ASIGNE LAS PROPIEDADES

                SimpleLog.Log("Se va a escanear")
                ' True together with the array asks EscanearTwain to return the IDs of the
                ' identified images; EscanearDi passes False and Nothing because it only
                ' digitizes. The count, configuration window and flat-bed manual flags go straight
                ' through.
                Resultado = ntTwainIdent.EscanearTwain(CarpetaImagenesEscaneadas, True, ImagenesIdentificadasToArray, EscanerNumeroDocumentosAProcesar, EscanerMostrarVentanaConfiguracion,
                                                      EscanerOrigenCamaPlanaManualCrearArchivoEsperaReverso, EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso)

                ' In-memory reading happens only when the scan succeeded and produced at least one
                ' image ID. The receipt path sends AcuseDeReciboID to a separate reader.
                If Resultado.Codigo = EResultado.Correcto AndAlso ImagenesIdentificadasToArray(0) <> 0 Then
                    If LeerAcuseDeRecibo = True Then
                        Resultado = ProcesarMemoriaDesdeEscanerAcuseRecibo(DocumentosProcesados, ImagenesIdentificadasToArray, CarpetaImagenesEscaneadas, AcuseDeReciboID, sBackgroundWorker)
                    Else
                        Resultado = ProcesarMemoriaDesdeEscaner(DocumentosProcesados, ImagenesIdentificadasToArray, CarpetaImagenesEscaneadas, sBackgroundWorker)
                    End If
                    DocumentoProcesado = DocumentosProcesados.FirstOrDefault
                    ' This return skips the closing log line at the end of the method.
                    Return Resultado
                ElseIf Resultado.Codigo = EResultado.Correcto Then
                    Resultado.Codigo = EResultado.RC_FAILURE
                    Resultado.Texto = ""
                    'no ha procesado nada
                End If
                DocumentoProcesado = DocumentosProcesados.FirstOrDefault

            End If


#End Region


        Catch ex As Exception
            ' An exception always returns General, whatever code an earlier step assigned.
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
            SimpleLog.Log(ex.ToString)
        End Try

        SimpleLog.Log($"Resultado de escanear archivo {Resultado.Texto}")
        Return Resultado
    End Function


    ''' <summary>
    ''' Reads every *.jpg in ProcesarRutaCarpetaOriginales, which unlike in the scanner path is
    ''' required. The progress-window and interleave globals are not set here, so they keep what the
    ''' last scanner call wrote.
    ''' </summary>
    Public Function ProcesarDesdeCarpeta() As IResultado Implements IProcesar.ProcesarDesdeCarpeta
        If Not EstadoLicencia.PermisoEjecutar Then Return New Resultado() With {.Codigo = EstadoLicencia.CodigoParaIntegrador, .Texto = EstadoLicencia.TextoParaIntegrador}

        If LeerAcuseDeRecibo And Not EstadoLicencia.LicenciaAdmiteAcusesRecibo Then
            Return New Resultado() With {
                    .Codigo = EResultado.LicenseProblem,
                    .Texto = "No dispone de licencia para Acuses de recibo"
                }
        End If

        Dim Documento As New obmezaDocumentoIdentidad

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.General

        Try
            ModProcesarDocumentos.glAsignarZonaimagen_Anverso = AsignarZonaImagen_Anverso
            ModProcesarDocumentos.glAsignarZonaimagen_Reverso = AsignarZonaImagen_Reverso
            ModProcesarDocumentos.ProcesarUnaSolaCara = EscanerObtenerSoloUnaCara
            ModProcesarDocumentos.glProcesarUnaSolaCaraAnverso = EscanerObtenerSoloUnaCaraAnverso
            ModProcesarDocumentos.glObtenerVariosDocumentos = EscanerObtenerVariosDocumentos
            If Not IsNothing(EscanerObtenerVariosDocumentosCalidad) Then
                ModProcesarDocumentos.glObtenerVariosDocumentosCalidad = EscanerObtenerVariosDocumentosCalidad
            End If
            ModProcesarDocumentos.glObtenerTipoDocEspecifico = ProcesarTipoDocEspecifico
            ModProcesarDocumentos.glProcesarArchivosdeMovil = ImagenesObtenidasCamara
            ModProcesarDocumentos.glObtenerFoto = ObtenerFoto
            ModProcesarDocumentos.glObtenerFirma = ObtenerFirma

            ModProcesarDocumentos.glProcesarSoloDetectarTipoDoc = AlProcesarDetectarTipoDocumentNoLeerDoc

            ModProcesarDocumentos.glLeerSoloICAO = LeerSoloICAO

            ModProcesarDocumentos.glRehaciendoOCR = False

            ModProcesarDocumentos.glObtenerNumeroSoporteconConfianza = ObtenerNumeroSoporteconConfianza
            ModProcesarDocumentos.glObtenerObtenerSoloNumeroDocumento = ObtenerSoloNumeroDocumento

            ModProcesarDocumentos.glProcesarA4Fotocopia = ProcesarA4Fotocopia

            If String.IsNullOrEmpty(ProcesarRutaCarpetaOriginales) = True Then
                Resultado.Codigo = EResultado.ErrorRutas
                Resultado.Texto = "No ha indicado ninguna carpeta para ser procesada en la Propiedad ProcesarRutaCarpetaOrigen"
                Return Resultado
            Else
                If FileIO.FileSystem.DirectoryExists(ProcesarRutaCarpetaOriginales) = False Then
                    Resultado.Codigo = EResultado.ErrorRutas
                    Resultado.Texto = "No se tiene acceso a la carpeta indicada en la propiedad ProcesarRutaCarpetaOrigen = " & ProcesarRutaCarpetaOriginales
                    Return Resultado
                End If
            End If

            If LeerAcuseDeRecibo = True Then
                ' Receipt mode uses a separate folder reader that takes no file pattern or
                ' progress offset.
                Resultado = ProcesarCarpetaAcuseRecibo(DocumentosProcesados, ProcesarRutaCarpetaOriginales, sBackgroundWorker)
            Else
                ' The final 0, compared with 200 in the SCANSNAP scanner path, is the only
                ' argument that differs from that call.
                Resultado = ProcesarCarpeta(DocumentosProcesados, ProcesarRutaCarpetaOriginales, "*.jpg", sBackgroundWorker, 0)
            End If

            DocumentoProcesado = DocumentosProcesados.FirstOrDefault

        Catch ex As Exception
            Resultado.Texto = ex.Message
        End Try


        Return Resultado
    End Function

    ''' <summary>
    ''' Reads one document from the paths already stored in DocumentoProcesado. The checks run in
    ''' this order: object present, front path given, front file exists, then the receipt licence.
    ''' The images are then loaded, the globals and size are set, the work is delegated, and both
    ''' image handles are released.
    ''' </summary>
    Public Function ProcesarArchivo() As IResultado Implements IProcesar.ProcesarArchivo
        If Not EstadoLicencia.PermisoEjecutar Then Return New Resultado() With {.Codigo = EstadoLicencia.CodigoParaIntegrador, .Texto = EstadoLicencia.TextoParaIntegrador}

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.General

        If IsNothing(Me.DocumentoProcesado) Then
            Resultado.Codigo = EResultado.ErrorProcesar
            Resultado.Texto = "No ha instanciado el Objeto de la propiedad Documento Procesado"
            Return Resultado
        ElseIf String.IsNullOrEmpty(Me.DocumentoProcesado.RutaImagenAnverso) = True Then
            Resultado.Codigo = EResultado.ErrorRutas
            Resultado.Texto = "No ha indicado ninguna ruta del archivo a ser procesado en la DocumentoProcesado.propiedad RutaImagenAnverso"
            Return Resultado
        ElseIf FileIO.FileSystem.FileExists(Me.DocumentoProcesado.RutaImagenAnverso) = False Then
            Resultado.Codigo = EResultado.ErrorRutas
            Resultado.Texto = "No se tiene acceso al archivo indicado en DocumentoProcesado.RutaImagenAnverso = " & Me.DocumentoProcesado.RutaImagenAnverso
            Return Resultado
        End If

        If LeerAcuseDeRecibo = True And EstadoLicencia.LicenciaAdmiteAcusesRecibo = False Then
            Return New Resultado() With {
                .Codigo = EResultado.LicenseProblem,
                .Texto = "No dispone de licencia para Acuses de recibo"
            }
        End If

        ' GdPicture reports failures through GetStat rather than exceptions, so the status is read
        ' right after every load, rotate or save.
        Dim IDImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromFile(DocumentoProcesado.RutaImagenAnverso)

        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            ' Even when the front fails to load, the document is put in the list so callers that
            ' only look at DocumentosProcesados still see the entry next to the error code.
            Me.DocumentosProcesados.Add(Me.DocumentoProcesado)
            Resultado.Codigo = EResultado.ErrorImagen
            Resultado.Texto = "No se ha podido cargar la imagen: " & oGdPictureImaging.GetStat.ToString
            Return Resultado
        End If

        ' -1 means "no back image". ProcesarElemento and the release code below both test for it.
        Dim IDImagenCaraB As Integer = -1

        If Not String.IsNullOrEmpty(Me.DocumentoProcesado.RutaImagenReverso) Then
            IDImagenCaraB = oGdPictureImaging.CreateGdPictureImageFromFile(DocumentoProcesado.RutaImagenReverso)
            If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
                Resultado.Codigo = EResultado.ErrorImagen
                ' When the back fails, the front handle already created is released before
                ' returning, and the document is not added to the list.
                Resultado.Texto = oGdPictureImaging.GetStat.ToString
                oGdPictureImaging.ReleaseGdPictureImage(IDImagenCaraA)
                Return Resultado
            End If
        End If


        ' Must run before the front handle is stored and before processing, because it sets the
        ' size globals and resamples the front to 300 dpi.
        AsignarVariablesGlobalesComunesArchivoStream(IDImagenCaraA)

        ' The module field carries this call's front, so a callee that replaces the handle (a
        ' rotation saved under a new name) leaves the new one there to be released below.
        ModComponenteGdPicture.ImagenCaraA = IDImagenCaraA

        Dim resultProceso As IResultado

        If EscanerObtenerVariosDocumentos = True Then
            ' True lets the split path delete the source files it has read; the stream entry point
            ' passes False because it has no files of its own.
            resultProceso = ProcesarVariosElementos(IDImagenCaraA, IDImagenCaraB, True)
        Else
            resultProceso = ProcesarElemento(IDImagenCaraA, IDImagenCaraB)
        End If

        oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
        If IDImagenCaraB <> -1 Then
            oGdPictureImaging.ReleaseGdPictureImage(IDImagenCaraB)
        End If


        Return resultProceso

    End Function

    ''' <summary>
    ''' Same flow as ProcesarArchivo, but the images come from streams. The front stream is required
    ''' and the back stream is optional. DocumentoProcesado must still exist because the module code
    ''' writes its results into it. A front load failure adds the document to the list, while a back
    ''' failure does not.
    ''' </summary>
    Public Function ProcesarDesdeStream(CaraA_Stream As Stream, CaraB_Stream As Stream) As IResultado Implements IProcesar.ProcesarDesdeStream
        If Not EstadoLicencia.PermisoEjecutar Then Return New Resultado() With {.Codigo = EstadoLicencia.CodigoParaIntegrador, .Texto = EstadoLicencia.TextoParaIntegrador}

        If LeerAcuseDeRecibo = True And EstadoLicencia.LicenciaAdmiteAcusesRecibo = False Then
            Return New Resultado() With {
                .Codigo = EResultado.LicenseProblem,
                .Texto = "No dispone de licencia para Acuses de recibo"
            }
        End If

        If IsNothing(DocumentoProcesado) Then
            Return New Resultado() With {
                .Codigo = EResultado.ErrorProcesar,
                .Texto = "No ha instanciado el Objeto de la propiedad Documento Procesado"
             }

        ElseIf IsNothing(CaraA_Stream) Then
            Return New Resultado() With {
                .Codigo = EResultado.ErrorProcesar,
                .Texto = "El Stream del anverso no puede ser nulo"
            }
        End If

        Dim IDImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromStream(CaraA_Stream)

        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            Me.DocumentosProcesados.Add(Me.DocumentoProcesado)
            Return New Resultado() With {
                    .Codigo = EResultado.ErrorImagen,
                    .Texto = oGdPictureImaging.GetStat.ToString
                }

        End If


        Dim IDImagenCaraB As Integer = -1

        If Not IsNothing(CaraB_Stream) Then
            IDImagenCaraB = oGdPictureImaging.CreateGdPictureImageFromStream(CaraB_Stream)
            If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
                ' GetStat describes the last library call, so it is read before the release call
                ' that would replace it.
                Dim estado As GdPictureStatus = oGdPictureImaging.GetStat
                oGdPictureImaging.ReleaseGdPictureImage(IDImagenCaraA)
                Return New Resultado() With {
                   .Codigo = EResultado.ErrorImagen,
                   .Texto = estado.ToString
               }
            End If
        End If


        AsignarVariablesGlobalesComunesArchivoStream(IDImagenCaraA)
        ModComponenteGdPicture.ImagenCaraA = IDImagenCaraA

        Dim resultadoProceso As IResultado = Nothing
        If EscanerObtenerVariosDocumentos = True Then
            resultadoProceso = ProcesarVariosElementos(IDImagenCaraA, IDImagenCaraB, False)
        Else
            resultadoProceso = ProcesarElemento(IDImagenCaraA, IDImagenCaraB)
        End If

        oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
        If IDImagenCaraB <> -1 Then
            oGdPictureImaging.ReleaseGdPictureImage(IDImagenCaraB)
        End If


        Return resultadoProceso

    End Function

    ''' <summary>
    ''' Shared set-up for the file, stream and passport-check entry points. It copies the options
    ''' into module globals and records the front image's physical size. It resamples the front to
    ''' 300 dpi unless receipt mode is on. DocumentoProcesado must not be Nothing when auto-detect
    ''' is on.
    ''' </summary>
    Private Sub AsignarVariablesGlobalesComunesArchivoStream(imageID As Integer)
        Dim FiltroImagen As New obmezaFiltrosImagen

        ModProcesarDocumentos.glAsignarZonaimagen_Anverso = AsignarZonaImagen_Anverso
        ModProcesarDocumentos.glAsignarZonaimagen_Reverso = AsignarZonaImagen_Reverso

        ModProcesarDocumentos.glObtenerTipoDocEspecifico = ProcesarTipoDocEspecifico
        ' With auto-detect, any type left from an earlier read of the same object is cleared so
        ' that the size checks start from Desconocido.
        If ModProcesarDocumentos.glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido Then DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Desconocido
        ModProcesarDocumentos.glProcesarArchivosdeMovil = ImagenesObtenidasCamara
        ModProcesarDocumentos.glObtenerFoto = ObtenerFoto
        ModProcesarDocumentos.glObtenerFirma = ObtenerFirma

        ModProcesarDocumentos.glProcesarSoloDetectarTipoDoc = AlProcesarDetectarTipoDocumentNoLeerDoc

        ModProcesarDocumentos.glLeerSoloICAO = LeerSoloICAO

        ModProcesarDocumentos.glRehaciendoOCR = False

        ModProcesarDocumentos.glObtenerNumeroSoporteconConfianza = ObtenerNumeroSoporteconConfianza
        ModProcesarDocumentos.glObtenerObtenerSoloNumeroDocumento = ObtenerSoloNumeroDocumento

        ModProcesarDocumentos.glProcesarA4Fotocopia = ProcesarA4Fotocopia

        ModProcesarDocumentos.ProcesarUnaSolaCara = EscanerObtenerSoloUnaCara
        ModProcesarDocumentos.glProcesarUnaSolaCaraAnverso = EscanerObtenerSoloUnaCaraAnverso

        ModProcesarDocumentos.glObtenerVariosDocumentos = EscanerObtenerVariosDocumentos
        If Not IsNothing(EscanerObtenerVariosDocumentosCalidad) Then
            ModProcesarDocumentos.glObtenerVariosDocumentosCalidad = EscanerObtenerVariosDocumentosCalidad
        End If

        ' The size comes from inches times 2.54; for example a front 3.37 in wide and 2.13 in high
        ' gives about 8.56 × 5.41 cm. ProcesarElemento and ProcesarVariosElementos classify from
        ' these two globals.
        ModComponenteGdPicture.dAnchoCentimetros = oGdPictureImaging.GetWidthInches(imageID) * 2.54
        ModComponenteGdPicture.dAltoCentimetros = oGdPictureImaging.GetHeightInches(imageID) * 2.54

        'AJUSTO LA RESOLUCION
        If Not LeerAcuseDeRecibo = True Then FiltroImagen.Ajustar_300Dpi(imageID)

    End Sub

    ''' <summary>
    ''' Classifies one front/back pair and reads it. With auto-detect the front's centimetre size
    ''' decides passport, oversized sheet (barcodes), scanner-lamp size (blank check) or card type,
    ''' rotating portrait images to landscape on disk. The back is then measured and classified the
    ''' same way, and the two verdicts are reconciled before ProcesarArchivo is called. Most paths
    ''' add DocumentoProcesado to DocumentosProcesados before returning.
    ''' </summary>
    Private Function ProcesarElemento(IDImagenCaraA As Integer, IDImagenCaraB As Integer) As IResultado

        ' Starts as "not an identity document". The front barcode check can overwrite it, and the
        ' back classification then reuses that value instead of scanning barcodes again.
        Dim tipoDocReverso As obmezaTipoDocumento = obmezaTipoDocumento.NoEsDocumentodeIdentidad
        Dim FiltroImagen As New obmezaFiltrosImagen

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.General

        Try
            ' The receipt branch returns from inside the Try, so it never reaches the final Add
            ' and the document is not put in DocumentosProcesados.
            If Me.LeerAcuseDeRecibo = True Then
                Dim ProcesadorAcuse = New ProcesadorDeAcusesRecibo()
                Return ProcesadorAcuse.Procesar(DocumentoProcesado, IDImagenCaraA, AcuseDeReciboID)
            End If

            ModComponenteGdPicture.ImagenCaraA = IDImagenCaraA

            Dim TipoDocReversoIdentificado As obmezaTipoDocumento = obmezaTipoDocumento.Desconocido
            Dim SumaTipoAnt As Integer = 0
            ' Size-based classification runs only when no specific type was forced; otherwise the
            ' forced type is taken as it is further down.
            If ModProcesarDocumentos.glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido Then

                ' A portrait image with one of the vertical passport sizes is labelled Pasaporte
                ' at once. The A5 lamp size is excluded and jumps to the non-passport checks,
                ' skipping the rotation block.
                If dAnchoCentimetros < dAltoCentimetros Then
                    If EsPasaporteVerticalSinRecortar(dAnchoCentimetros, dAltoCentimetros) OrElse EsPasaporteVerticalA5MalRecortado(dAnchoCentimetros, dAltoCentimetros) Then
                        If EsTamannoLamparaAvisionA5(dAnchoCentimetros, dAltoCentimetros) Then GoTo tratarNoPasaporte
                        DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Pasaporte
                        GoTo finProceso
                    End If
                End If

                ' AndAlso binds tighter than OrElse, so this reads as (portrait, not the biggest
                ' known size, not either lamp size, and no type by size) OrElse a horizontal
                ' passport size OrElse a mis-cropped horizontal A5. Either way the image is
                ' rotated a quarter turn and labelled Pasaporte.
                If dAnchoCentimetros < dAltoCentimetros AndAlso Not EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) AndAlso
                     Not EsTamannoLamparaFujitsuFi6x(dAnchoCentimetros, dAltoCentimetros) AndAlso Not EsTamannoLamparaAvisionA5(dAnchoCentimetros, dAltoCentimetros) AndAlso
                    DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros) = obmezaTipoDocumento.Desconocido OrElse
                    EsPasaporteHorizontalSinRecortar(dAnchoCentimetros, dAltoCentimetros) OrElse EsPasaportehorintalA5MalRecortado(dAnchoCentimetros, dAltoCentimetros) Then

                    oGdPictureImaging.Rotate(ImagenCaraA, System.Drawing.RotateFlipType.Rotate90FlipNone)
                    ' The rotated front is written over its own file so later reads and the caller
                    ' see the upright image. A .jpg or .jpeg path gets JPEG at quality 100; any
                    ' other extension gets uncompressed TIFF data under the same name.
                    If DocumentoProcesado.RutaImagenAnverso.ToLower.EndsWith(".jpg") OrElse DocumentoProcesado.RutaImagenAnverso.ToLower.EndsWith(".jpeg") Then
                        oGdPictureImaging.SaveAsJPEG(ImagenCaraA, DocumentoProcesado.RutaImagenAnverso, 100)
                    Else
                        oGdPictureImaging.SaveAsTIFF(ImagenCaraA, DocumentoProcesado.RutaImagenAnverso, TiffCompression.TiffCompressionNONE)
                    End If

                    If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
                        Resultado.Codigo = EResultado.ErrorImagen
                        Resultado.Texto = oGdPictureImaging.GetStat.ToString
                        Return Resultado
                    End If

                    ' The rotation is tracked modulo 360; for example a face already at 270
                    ' becomes (270 + 90) Mod 360 = 0.
                    Dim nuevoGrado As Integer = (DocumentoProcesado.RotacionCaraA + 90) Mod 360
                    DocumentoProcesado.RotacionCaraA = nuevoGrado

                    ' Width and height are swapped so that the checks after the rotation compare
                    ' landscape sizes, for example 9 × 12.5 cm becomes 12.5 × 9 cm.
                    Dim sumAly As Double = dAltoCentimetros
                    dAltoCentimetros = dAnchoCentimetros
                    dAnchoCentimetros = sumAly
                    DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Pasaporte
                End If
tratarNoPasaporte:
                If DocumentoProcesado.TipoDeDocumento <> obmezaTipoDocumento.Pasaporte Then

                    ' An image larger than any known document is treated as a sheet. Barcodes are
                    ' read only if the configuration allows it, and the type is first reset to
                    ' Desconocido so the detector fills it in from scratch.
                    If EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) Then
                        tipoDocReverso = obmezaTipoDocumento.NoEsDocumentodeIdentidad
                        Dim detectarBarcodes As Boolean = False

                        detectarBarcodes = New ntnIdentidad().Configuracion.ComprobarPermisoLecturaCodigosBarras

                        If detectarBarcodes Then

                            Dim ObtnerCodBarras As Obtener_CodigoBarras = New Obtener_CodigoBarras With {
                                .ImageIDOriginal = ImagenCaraA
                            }
                            DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Desconocido
                            ObtnerCodBarras.ResDocIdentidad = DocumentoProcesado
                            tipoDocReverso = ObtnerCodBarras.DetectarTipoCodBarras
                        End If

                        ' With no barcode reading allowed, or no identity document found in the
                        ' barcodes, the front is marked as not an identity document.
                        If tipoDocReverso = obmezaTipoDocumento.NoEsDocumentodeIdentidad OrElse Not detectarBarcodes Then DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.NoEsDocumentodeIdentidad

                    ElseIf EsTamannoLamparaFujitsuFi6x(dAnchoCentimetros, dAltoCentimetros) OrElse EsTamannoLamparaAvisionA5(dAnchoCentimetros, dAltoCentimetros) Then
                        ' At either lamp size the front is checked for an empty face, with 95 and
                        ' two False flags passed to Detectar_CaraVacia. An empty face is marked as
                        ' not a document and gets the fixed text as its number so callers can
                        ' recognise it.
                        Dim detectar As New obmezaDetectarCarasBlancoNegras
                        detectar._ImageId = ImagenCaraA

                        If detectar.Detectar_CaraVacia(95, False, False) Then
                            DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.NoEsDocumentodeIdentidad
                            DocumentoProcesado.NumeroDocumento = "Imagen sin documento"
                        End If

                    Else
                        ' Any other portrait front below the oversized limit is turned a quarter
                        ' turn and saved in the same way, but without the passport label. The type
                        ' is then taken from the (possibly swapped) size.
                        If dAnchoCentimetros < dAltoCentimetros AndAlso Not EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) Then

                            oGdPictureImaging.Rotate(ImagenCaraA, System.Drawing.RotateFlipType.Rotate90FlipNone)

                            If DocumentoProcesado.RutaImagenAnverso.ToLower.EndsWith(".jpg") OrElse DocumentoProcesado.RutaImagenAnverso.ToLower.EndsWith(".jpeg") Then
                                oGdPictureImaging.SaveAsJPEG(ImagenCaraA, DocumentoProcesado.RutaImagenAnverso, 100)
                            Else
                                oGdPictureImaging.SaveAsTIFF(ImagenCaraA, DocumentoProcesado.RutaImagenAnverso, TiffCompression.TiffCompressionNONE)
                            End If

                            If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
                                Resultado.Codigo = EResultado.ErrorImagen
                                Resultado.Texto = oGdPictureImaging.GetStat.ToString
                                Return Resultado
                            End If

                            Dim nuevoGrado As Integer = (DocumentoProcesado.RotacionCaraA + 90) Mod 360
                            DocumentoProcesado.RotacionCaraA = nuevoGrado

                            Dim sumAly As Double = dAltoCentimetros
                            dAltoCentimetros = dAnchoCentimetros
                            dAnchoCentimetros = sumAly

                        End If
                        DocumentoProcesado.TipoDeDocumento = DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros)
                    End If
                End If
finProceso:

            Else
                DocumentoProcesado.TipoDeDocumento = ModProcesarDocumentos.glObtenerTipoDocEspecifico
            End If

            '*******************************************************
            'Comprobar si tiene mas de una imagen
            '*******************************************************

            'Hasta que no esté codificado esto y demostrado que no funciona, no se podrá pasar el pasaporte por la Vidente.
            If DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Pasaporte AndAlso dAnchoCentimetros < 12.4 AndAlso dAltoCentimetros < 10.3 Then
                Dim resulDetec As New Resultado
                ' The pattern detector expects 0, not -1, when there is no back image.
                resulDetec = DetectarTipoPatron(DocumentoProcesado, ImagenCaraA, If(IDImagenCaraB = -1, 0, IDImagenCaraB))
                ' Codes above Correcto are treated as a failed detection.
                If resulDetec.Codigo > EResultado.Correcto OrElse DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Desconocido OrElse
                                                (DocumentoProcesado.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.IDFranciaCaraA AndAlso
                                                 DocumentoProcesado.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.IDAlemaniaAntiguoCaraA AndAlso
                                                 DocumentoProcesado.TipoDeDocumentoAnverso <> obmezaTipoCarasDocumento.IDRumaniaCaraA) Then
                    DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Pasaporte
                End If
            End If

            ' Sets the face the front image shows, based on the type. For a passport the back path
            ' is cleared, so only the front is used from here on.
            Select Case DocumentoProcesado.TipoDeDocumento
                Case obmezaTipoDocumento.Pasaporte
                    DocumentoProcesado.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.PasaporteEspanol
                    DocumentoProcesado.RutaImagenReverso = ""
                Case obmezaTipoDocumento.DNIAntiguo
                    DocumentoProcesado.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNIAntiguoCaraA
                Case obmezaTipoDocumento.NoEsDocumentodeIdentidad
                    DocumentoProcesado.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.NoEsDocumentodeIdentidad
                Case obmezaTipoDocumento.DNI
                    ' For DNI the face is decided by OCR when the front must stand alone:
                    ' single-face mode with auto-detect, or two-face mode with no back image.
                    ' Otherwise the front is taken as face A.
                    If (ProcesarUnaSolaCara AndAlso ModProcesarDocumentos.glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido) OrElse
                         (Not ProcesarUnaSolaCara AndAlso IDImagenCaraB = -1) Then

                        Dim procesoDetectarAnvRev As New DetectarSiAnversoReversoCara()
                        Dim EsReverso As Boolean = False

                        procesoDetectarAnvRev.OCrDetectar_EsCaraB(ImagenCaraA, EsReverso)

                        If EsReverso = True Then
                            DocumentoProcesado.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraA
                        Else
                            DocumentoProcesado.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraB
                        End If
                    Else
                        DocumentoProcesado.TipoDeDocumentoAnverso = obmezaTipoCarasDocumento.DNICaraA
                    End If

                Case obmezaTipoDocumento.eDNI
                    'Renovado

            End Select

            ' A passport is read from the front alone; 0 stands for "no back image" in
            ' ProcesarArchivo.
            If DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Pasaporte Then
                Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ImagenCaraA, 0)
            Else
                ' Single-face mode reads only the front. If the module reports ImagenVolteada, the
                ' face is turned 180 degrees and read once more. A second ImagenVolteada is
                ' accepted as Correcto, so there is at most one retry. A non-document returns
                ' Correcto without any read.
                If ModProcesarDocumentos.ProcesarUnaSolaCara Then

                    If DocumentoProcesado.TipoDeDocumento <> obmezaTipoDocumento.NoEsDocumentodeIdentidad Then
                        Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ImagenCaraA, 0)
                        If Resultado.Codigo = EResultado.ImagenVolteada Then
                            Dim rotarDocumento As New RotarDocumentoidentidad(DocumentoProcesado, True)
                            'y vuelvo a  procesar
                            Resultado = rotarDocumento.RotarCara180Grados(ImagenCaraA)
                            Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ImagenCaraA, 0)
                            If Resultado.Codigo = EResultado.ImagenVolteada Then Resultado.Codigo = EResultado.Correcto
                        End If
                        DocumentosProcesados.Add(Me.DocumentoProcesado)
                        Return Resultado
                    Else
                        Resultado.Codigo = EResultado.Correcto
                        DocumentosProcesados.Add(Me.DocumentoProcesado)
                        Return Resultado
                    End If
                End If


                Dim ri As Integer = 0
                ri = ri + 1
                ' Two-face mode without a back image falls back to reading the front alone.
                If IDImagenCaraB = -1 Then
                    Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ImagenCaraA, 0)
                    DocumentosProcesados.Add(Me.DocumentoProcesado)
                    Return Resultado
                End If

                ' The back handle is stored in the module field before it is used, because the
                ' rotation, save, measuring and barcode steps below all work on
                ' ModComponenteGdPicture.ImagenCaraB.
                ModComponenteGdPicture.ImagenCaraB = IDImagenCaraB

                If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
                    Resultado.Codigo = EResultado.ErrorImagen
                    Resultado.Texto = oGdPictureImaging.GetStat.ToString
                    DocumentosProcesados.Add(Me.DocumentoProcesado)
                    Return Resultado
                End If

                ' The back is resampled and measured like the front. From here the size globals
                ' hold the back's dimensions and the front's are no longer available.
                FiltroImagen.Ajustar_300Dpi(ModComponenteGdPicture.ImagenCaraB)

                dAnchoCentimetros = oGdPictureImaging.GetWidthInches(ModComponenteGdPicture.ImagenCaraB) * 2.54
                dAltoCentimetros = oGdPictureImaging.GetHeightInches(ModComponenteGdPicture.ImagenCaraB) * 2.54


                ' A portrait back is turned three quarters, the opposite direction to the front,
                ' and saved over its own file using the same extension rule. For example,
                ' RotacionCaraB 90 becomes (90 + 270) Mod 360 = 0.
                If dAnchoCentimetros < dAltoCentimetros AndAlso Not EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) Then

                    oGdPictureImaging.Rotate(ModComponenteGdPicture.ImagenCaraB, System.Drawing.RotateFlipType.Rotate270FlipNone)

                    If DocumentoProcesado.RutaImagenReverso.ToLower.EndsWith(".jpg") OrElse DocumentoProcesado.RutaImagenReverso.ToLower.EndsWith(".jpeg") Then
                        oGdPictureImaging.SaveAsJPEG(ModComponenteGdPicture.ImagenCaraB, DocumentoProcesado.RutaImagenReverso, 100)
                    Else
                        oGdPictureImaging.SaveAsTIFF(ModComponenteGdPicture.ImagenCaraB, DocumentoProcesado.RutaImagenReverso, TiffCompression.TiffCompressionNONE)
                    End If
                    If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
                        Resultado.Codigo = EResultado.ErrorImagen
                        Resultado.Texto = oGdPictureImaging.GetStat.ToString
                        DocumentosProcesados.Add(Me.DocumentoProcesado)
                        Return Resultado
                    End If

                    Dim nuevoGrado As Integer = (DocumentoProcesado.RotacionCaraB + 270) Mod 360
                    DocumentoProcesado.RotacionCaraB = nuevoGrado

                    Dim sumAly As Double = dAltoCentimetros
                    dAltoCentimetros = dAnchoCentimetros
                    dAnchoCentimetros = sumAly

                End If


                ' With auto-detect, an oversized back is classified by barcodes, if allowed. The
                ' front's barcode result is reused when it found anything; otherwise the back
                ' itself is scanned. Other backs are classified by size. A forced type applies to
                ' the back as well.
                If (ModProcesarDocumentos.glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido) Then
                    If EsTamannoMasGrandeDocConocido(dAnchoCentimetros, dAltoCentimetros) AndAlso New ntnIdentidad().Configuracion.ComprobarPermisoLecturaCodigosBarras Then
                        If tipoDocReverso = obmezaTipoDocumento.NoEsDocumentodeIdentidad Then
                            Dim DetectorCodBarras As New Obtener_CodigoBarras() With {
                                .ImageIDOriginal = ModComponenteGdPicture.ImagenCaraB,
                                .ResDocIdentidad = DocumentoProcesado
                            }

                            TipoDocReversoIdentificado = DetectorCodBarras.DetectarTipoCodBarras
                            tipoDocReverso = TipoDocReversoIdentificado
                        Else
                            TipoDocReversoIdentificado = tipoDocReverso
                        End If
                    Else
                        TipoDocReversoIdentificado = DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros)
                    End If
                Else
                    TipoDocReversoIdentificado = ModProcesarDocumentos.glObtenerTipoDocEspecifico

                End If

                '*******************************************************************************************

                If TipoDocReversoIdentificado <> DocumentoProcesado.TipoDeDocumento OrElse TipoDocReversoIdentificado = obmezaTipoDocumento.PermisoConducir Then

                    Select Case TipoDocReversoIdentificado
                        Case obmezaTipoDocumento.Pasaporte
                            ' The back looks like a passport, so only the front is read.
                            Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ImagenCaraA, 0)
                        Case obmezaTipoDocumento.DNIAntiguo
                            ' No read is done here, and Resultado keeps its General code.
                            ri = ri - 1
                        Case obmezaTipoDocumento.NoEsDocumentodeIdentidad
                            ' A non-document back ends with Correcto and no read.
                            Resultado.Codigo = EResultado.Correcto
                        Case obmezaTipoDocumento.DNI

                            ' A DNI back changes the document only when the front was unknown or a
                            ' driving permit. In that case the document becomes a DNI with
                            ' opposite faces and both images are read; otherwise nothing is read
                            ' and the code stays General.
                            If Not (DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Desconocido Or DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.PermisoConducir) Then

                            Else
                                DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.DNI

                                DocumentoProcesado.TipoDeDocumentoAnverso = GetCaraContrariaMismoDoc(TipoDocReversoIdentificado)
                                'cara contraria
                                DocumentoProcesado.TipoDeDocumentoReverso = TipoDocReversoIdentificado
                                Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ImagenCaraA, ImagenCaraB)
                            End If

                        Case obmezaTipoDocumento.PermisoConducir
                            ' Driving-permit back: an unknown front becomes a DNI whose back is
                            ' the face opposite the front. Two permit verdicts reset the type to
                            ' Desconocido for the module to decide. Any other front is re-detected
                            ' by pattern on the front alone before its opposite face is set. All
                            ' three cases then read both images, and that read's result replaces
                            ' the detection result.
                            If DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Desconocido Then

                                DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.DNI
                                DocumentoProcesado.TipoDeDocumentoReverso = GetCaraContrariaMismoDoc(DocumentoProcesado.TipoDeDocumentoAnverso)
                            ElseIf DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.PermisoConducir Then
                                DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Desconocido
                            Else
                                Resultado = ModDetectarTipoDocumento.DetectarTipoPatron(DocumentoProcesado, ImagenCaraA, 0)

                                DocumentoProcesado.TipoDeDocumentoReverso = GetCaraContrariaMismoDoc(DocumentoProcesado.TipoDeDocumentoAnverso)
                            End If

                            Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ImagenCaraA, ImagenCaraB)
                        Case Else
                            ' A permit label left on the front is cleared so that ProcesarArchivo
                            ' decides the type from both images instead of taking the permit
                            ' verdict.
                            If DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.PermisoConducir Then
                                DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Desconocido

                            End If

                            Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ImagenCaraA, ImagenCaraB)
                    End Select

                Else
                    Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ImagenCaraA, ImagenCaraB)
                    If Resultado.Codigo = EResultado.ImagenVolteada Then

                        Dim rotarDocumento As New RotarDocumentoidentidad(DocumentoProcesado, True)
                        'y vuelvo a  procesar
                        Resultado = rotarDocumento.RotarCara180Grados(ImagenCaraA)
                        Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ImagenCaraA, ImagenCaraB)
                        If Resultado.Codigo = EResultado.ImagenVolteada Then Resultado.Codigo = EResultado.Correcto
                    End If

                End If

            End If

        Catch ex As Exception
            ' Only the text is recorded; the code keeps whatever value was last assigned before
            ' the exception, General if none.
            Resultado.Texto = ex.Message
        End Try
        ' The same object is added once per call. Paths that returned earlier added it themselves,
        ' except the receipt branch and the front save failures after rotation, which return
        ' without adding it.
        DocumentosProcesados.Add(Me.DocumentoProcesado)
        Return Resultado

    End Function

    ''' <summary>
    ''' Splits one large image into several documents when multi-document mode is on and the front
    ''' is larger than an ID card. The pieces are read in memory, the first new list entry becomes
    ''' DocumentoProcesado, and the source files may be deleted. Anything else is handled by
    ''' ProcesarElemento.
    ''' </summary>
    Private Function ProcesarVariosElementos(IDImagenCaraA As Integer, IDImagenCaraB As Integer, DeboBorrarArchivos As Boolean) As IResultado

        Dim FiltroImagen As New obmezaFiltrosImagen

        Dim Resultado As New Resultado


        ' This is the module global copied from EscanerObtenerVariosDocumentos in
        ' AsignarVariablesGlobalesComunesArchivoStream, which must therefore run first.
        If ModProcesarDocumentos.glObtenerVariosDocumentos Then
            ' The size globals still hold the front's size here, because the back is only measured
            ' inside ProcesarElemento.
            If EsTamannoMasGrandeDocTarjetaDNI(dAnchoCentimetros, dAltoCentimetros) Then


                Dim Proceso As New obmezaDividirImagen

                ModComponenteGdPicture.ImagenCaraA = IDImagenCaraA
                Proceso._ImageId_A = IDImagenCaraA

                Proceso.DistinguirUnSoloPasaporte = True

                ' The back image is optional. When present it is resampled to 300 dpi before the
                ' splitter gets it, matching the front that was resampled earlier.
                If IDImagenCaraB <> -1 Then
                    ModComponenteGdPicture.ImagenCaraB = IDImagenCaraB

                    FiltroImagen.Ajustar_300Dpi(ModComponenteGdPicture.ImagenCaraB)
                    Proceso._ImageId_B = ModComponenteGdPicture.ImagenCaraB
                End If

                Resultado = Proceso.ObtenerArrayImagenes_DividirArchivo
                ' The split counts as done only when it succeeds and returns an image array;
                ' otherwise the unsplit document is added with the splitter's code.
                If Resultado.Codigo = EResultado.Correcto AndAlso Not IsNothing(Proceso.ArrayImagenes) Then

                    ' The output base is the front's folder plus its file name without extension;
                    ' for example "scan01.jpg" in folder D gives D\scan01 as the base passed on
                    ' for the pieces.
                    Dim RutaArchivoSalvarArchivos As String = System.IO.Path.GetFileNameWithoutExtension(DocumentoProcesado.RutaImagenAnverso)
                    RutaArchivoSalvarArchivos = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(DocumentoProcesado.RutaImagenAnverso), RutaArchivoSalvarArchivos)


                    Dim RutaImagenCaraDocumento As String = DocumentoProcesado.RutaImagenAnverso
                    Dim CuentaPrevia As Integer = DocumentosProcesados.Count
                    ' The count taken before the call marks where this split's entries start.
                    ' Nothing is passed as the worker, so no progress is reported during the split
                    ' read.
                    Resultado = ModProcesarDocumentos.ProcesarMemoriaDesdeEscaner(DocumentosProcesados, Proceso.ArrayImagenes, RutaArchivoSalvarArchivos, Nothing)

                    ' Only the file entry points ask for deletion. The front file is always
                    ' removed then, and the back file only when the splitter did not crop a single
                    ' passport and a back path is set.
                    If DeboBorrarArchivos Then
                        System.IO.File.Delete(RutaImagenCaraDocumento)

                        If Not Proceso.RecortadoSoloUnPasaporte AndAlso Not DocumentoProcesado.RutaImagenReverso Is Nothing AndAlso Not String.IsNullOrEmpty(DocumentoProcesado.RutaImagenReverso) Then System.IO.File.Delete(DocumentoProcesado.RutaImagenReverso)
                    End If

                    ' The first entry added by this split becomes the current document.
                    If DocumentosProcesados.Count > CuentaPrevia Then DocumentoProcesado = DocumentosProcesados(CuentaPrevia)
                Else
                    DocumentosProcesados.Add(DocumentoProcesado)
                End If

                Return Resultado
            End If
        End If

        ' Used when multi-document mode is off or the image is no larger than an ID card.
        Return ProcesarElemento(IDImagenCaraA, IDImagenCaraB)
    End Function

    ''' <summary>
    ''' Only digitizes. Images go to the folder through either scan path, but none are read, and
    ''' DocumentosProcesados is left untouched. The code starts as Correcto, unlike the reading
    ''' entry points, and the receipt licence is not checked.
    ''' </summary>
    Public Function EscanearDi() As IResultado Implements IProcesar.EscanearDi
        If Not EstadoLicencia.PermisoEjecutar Then Return New Resultado() With {.Codigo = EstadoLicencia.CodigoParaIntegrador, .Texto = EstadoLicencia.TextoParaIntegrador}

        Dim ntTwainIdent As New obmezaTwainIdentidad(HandlerVentana)

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.Correcto

        Dim CarpetaImagenesEscaneadas As String = ""


        Try
            ModProcesarDocumentos.glObtenerTipoDocEspecifico = ProcesarTipoDocEspecifico

            ModProcesarDocumentos.ProcesarUnaSolaCara = EscanerObtenerSoloUnaCara
            ModProcesarDocumentos.glProcesarUnaSolaCaraAnverso = EscanerObtenerSoloUnaCaraAnverso

            ModProcesarDocumentos.glObtenerVariosDocumentos = EscanerObtenerVariosDocumentos
            If Not IsNothing(EscanerObtenerVariosDocumentosCalidad) Then
                ModProcesarDocumentos.glObtenerVariosDocumentosCalidad = EscanerObtenerVariosDocumentosCalidad
            End If
            ModProcesarDocumentos.glMostrarVentanaProgresoEscaner = EscanerMostrarVentanaProgreso


#Region "Escaneando con aplicación de Twain"

            If String.IsNullOrEmpty(ProcesarRutaCarpetaOriginales) = True Then
                CarpetaImagenesEscaneadas = ""
            Else
                If FileIO.FileSystem.DirectoryExists(ProcesarRutaCarpetaOriginales) = False Then
                    Resultado.Codigo = EResultado.ErrorRutas
                    Resultado.Texto = "No se tiene acceso a la carpeta indicada en la propiedad ProcesarRutaCarpetaOrigen = " & ProcesarRutaCarpetaOriginales
                    Return Resultado
                End If
                CarpetaImagenesEscaneadas = ProcesarRutaCarpetaOriginales
            End If


            'MANDO EL OBJETO GLOBAL DE LA dll PARA QUE LE ASIGNE LAS PROPIEDADES
            If Not sBackgroundWorker Is Nothing AndAlso sBackgroundWorker.WorkerReportsProgress Then
                sBackgroundWorker.ReportProgress(1)
                ' Unlike ProcesarDesdeEscaner, the worker is handed to the TWAIN helper only when
                ' it reports progress.
                ntTwainIdent.m_BackGroundWorker = sBackgroundWorker
            End If

            ntTwainIdent.ePaperSuply = EscanerOrigenPapel
            ntTwainIdent.RetardoCamaPlana = EscanerRetardoCamaPlana
            ntTwainIdent.RecortePorTamaño = EscanerRecortePorTamano
            ntTwainIdent.ColorImagen = EscanerColorImagen

            Dim escanerNombre As String = GetEscanerNombre().ToUpper()

            If escanerNombre.Contains("SCANSNAP") Then

                Dim TwainIDentidad As New ScanSnapDigitalizar
                ' This branch passes the property itself instead of the checked folder variable,
                ' and the crop setting is not given to the digitizer here.
                Resultado = TwainIDentidad.DigitalizarScanSnap(ProcesarRutaCarpetaOriginales)
            Else
                ' False and Nothing ask for files only, with no in-memory image IDs returned.
                Resultado = ntTwainIdent.EscanearTwain(CarpetaImagenesEscaneadas, False, Nothing, EscanerNumeroDocumentosAProcesar, EscanerMostrarVentanaConfiguracion,
                                                      EscanerOrigenCamaPlanaManualCrearArchivoEsperaReverso, EscanerOrigenCamaPlanaManualMostrarFormularioConImagenEsperaReverso)
            End If


#End Region


        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' Reads the stored DocumentoProcesado again with glRehaciendoOCR = True. Multi-document
    ''' splitting is switched off. The front image is loaded into the module field, and 0 marks "no
    ''' back image" here instead of -1. The method then takes a passport, receipt, single-face or
    ''' two-face path. Pattern detection writes into a scratch document first, and its faces are
    ''' copied over only when they fit the forced type.
    ''' </summary>
    Public Function ReLeerDatos_DocumentoProcesado() As IResultado Implements IProcesar.ReLeerDatos_DocumentoProcesado
        If Not EstadoLicencia.PermisoEjecutar Then Return New Resultado() With {.Codigo = EstadoLicencia.CodigoParaIntegrador, .Texto = EstadoLicencia.TextoParaIntegrador}

        Dim Documento As New obmezaDocumentoIdentidad

        Dim Resultado As New Resultado
        Resultado.Codigo = EResultado.General

        Dim FiltroImagen As New obmezaFiltrosImagen


        Try

            If IsNothing(Me.DocumentoProcesado) Then
                Resultado.Codigo = EResultado.ErrorProcesar
                Resultado.Texto = "No ha instanciado el Objeto de la propiedad Documento Procesado"
                Return Resultado
            End If

            ModProcesarDocumentos.glAsignarZonaimagen_Anverso = AsignarZonaImagen_Anverso
            ModProcesarDocumentos.glAsignarZonaimagen_Reverso = AsignarZonaImagen_Reverso

            ModProcesarDocumentos.glObtenerTipoDocEspecifico = ProcesarTipoDocEspecifico

            ModProcesarDocumentos.glProcesarArchivosdeMovil = ImagenesObtenidasCamara
            ModProcesarDocumentos.glObtenerFoto = ObtenerFoto
            ModProcesarDocumentos.glObtenerFirma = ObtenerFirma
            ModProcesarDocumentos.glProcesarSoloDetectarTipoDoc = AlProcesarDetectarTipoDocumentNoLeerDoc

            ModProcesarDocumentos.glLeerSoloICAO = LeerSoloICAO

            ModProcesarDocumentos.glRehaciendoOCR = True

            ModProcesarDocumentos.glObtenerNumeroSoporteconConfianza = ObtenerNumeroSoporteconConfianza
            ModProcesarDocumentos.glObtenerObtenerSoloNumeroDocumento = ObtenerSoloNumeroDocumento
            ModProcesarDocumentos.glProcesarA4Fotocopia = ProcesarA4Fotocopia

            If String.IsNullOrEmpty(DocumentoProcesado.RutaImagenAnverso) = True Then
                Resultado.Codigo = EResultado.ErrorRutas
                Resultado.Texto = "No ha indicado ninguna ruta del archivo a ser procesado en la DocumentoProcesado.propiedad RutaImagenAnverso"
                Return Resultado
            Else
                If FileIO.FileSystem.FileExists(DocumentoProcesado.RutaImagenAnverso) = False Then
                    Resultado.Codigo = EResultado.ErrorRutas
                    Resultado.Texto = "No se tiene acceso al archivo indicado en DocumentoProcesado.RutaImagenAnverso = " & DocumentoProcesado.RutaImagenAnverso
                    Return Resultado
                End If

            End If

            ModProcesarDocumentos.ProcesarUnaSolaCara = EscanerObtenerSoloUnaCara
            ModProcesarDocumentos.glProcesarUnaSolaCaraAnverso = EscanerObtenerSoloUnaCaraAnverso

            ' Re-reading always works on one document; the multi-document option is ignored.
            ModProcesarDocumentos.glObtenerVariosDocumentos = False

            ModComponenteGdPicture.ImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromFile(DocumentoProcesado.RutaImagenAnverso)
            ModComponenteGdPicture.ImagenCaraB = 0


            If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
                Resultado.Codigo = EResultado.ErrorImagen
                Resultado.Texto = oGdPictureImaging.GetStat.ToString
                Return Resultado

            End If


            dAnchoCentimetros = oGdPictureImaging.GetWidthInches(ModComponenteGdPicture.ImagenCaraA) * 2.54
            dAltoCentimetros = oGdPictureImaging.GetHeightInches(ModComponenteGdPicture.ImagenCaraA) * 2.54

            'AJUSTO LA RESOLUCION

            If Not LeerAcuseDeRecibo = True Then FiltroImagen.Ajustar_300Dpi(ModComponenteGdPicture.ImagenCaraA)


            ' The forced type replaces whatever type the document held, so with Desconocido the
            ' size checks below start from scratch.
            DocumentoProcesado.TipoDeDocumento = ModProcesarDocumentos.glObtenerTipoDocEspecifico

            If DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Desconocido Then

                ' Unlike ProcesarElemento, this check neither rotates nor saves; a matching size
                ' just labels the document Pasaporte.
                If EsPasaporteVerticalA5MalRecortado(dAnchoCentimetros, dAltoCentimetros) OrElse
                EsPasaporteVerticalSinRecortar(dAnchoCentimetros, dAltoCentimetros) OrElse
                EsPasaporteHorizontalSinRecortar(dAnchoCentimetros, dAltoCentimetros) OrElse
                DetectarTipoPorTamaño(dAnchoCentimetros, dAltoCentimetros) = obmezaTipoDocumento.Pasaporte Then
                    DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Pasaporte
                End If

            End If

            If DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Pasaporte Then
                Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ModComponenteGdPicture.ImagenCaraA, 0)
            ElseIf DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.AcuseRecibo Then
                Dim ProcesadorAcuse = New ProcesadorDeAcusesRecibo()
                Return ProcesadorAcuse.Procesar(DocumentoProcesado, ModComponenteGdPicture.ImagenCaraA, AcuseDeReciboID)
            ElseIf ModProcesarDocumentos.ProcesarUnaSolaCara OrElse String.IsNullOrEmpty(DocumentoProcesado.RutaImagenReverso) = True Then
                Dim anversoMirando As Boolean

                ' Pattern detection runs only while the type is still Desconocido; cheques,
                ' barcode types and known types keep their faces.
                If DocumentoProcesado.TipoDeDocumento <> obmezaTipoDocumento.Cheque AndAlso
                    DocumentoProcesado.TipoDeDocumento <> obmezaTipoDocumento.CodigoBarras1D AndAlso
                    DocumentoProcesado.TipoDeDocumento <> obmezaTipoDocumento.CodigoBarrasDataMatrix AndAlso
                    DocumentoProcesado.TipoDeDocumento <> obmezaTipoDocumento.CodigoBarrasPDF417 AndAlso
                    DocumentoProcesado.TipoDeDocumento <> obmezaTipoDocumento.CodigoBarrasQR AndAlso
                    DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Desconocido Then

                    ' Detection writes into the scratch Documento, so DocumentoProcesado changes
                    ' only if the result passes the check below.
                    Resultado = DetectarTipoPatron(Documento, ModComponenteGdPicture.ImagenCaraA, 0)


                    If Resultado.Codigo = EResultado.Correcto Then
                        If Documento.TipoDeDocumento = ModProcesarDocumentos.glObtenerTipoDocEspecifico OrElse
                            ModProcesarDocumentos.glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido OrElse
                            ModProcesarDocumentos.glObtenerTipoDocEspecifico = obmezaTipoDocumento.NoEsDocumentodeIdentidad Then
                            DocumentoProcesado.TipoDeDocumentoAnverso = Documento.TipoDeDocumentoAnverso
                            DocumentoProcesado.TipoDeDocumentoReverso = Documento.TipoDeDocumentoReverso
                            ' The document type is derived from the detected front face, so face
                            ' and type stay consistent.
                            DocumentoProcesado.TipoDeDocumento = ModDetectarTipoPorColores.TipoDocumentoPorCara(DocumentoProcesado.TipoDeDocumentoAnverso)
                        End If
                    End If

                    ' Still unclassified, or not an identity document: both handles are released
                    ' and Correcto is returned without a read.
                    If DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Desconocido OrElse DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.NoEsDocumentodeIdentidad Then
                        ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ModComponenteGdPicture.ImagenCaraA)
                        ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ModComponenteGdPicture.ImagenCaraB)
                        Resultado.Codigo = EResultado.Correcto
                        Return Resultado
                    End If

                    Dim procesoDetectarAnvRev As New DetectarSiAnversoReversoCara()
                    ' The flag passed by reference receives the OCR verdict on the front image.
                    procesoDetectarAnvRev.OCrDetectar_EsCaraB(ModComponenteGdPicture.ImagenCaraA, anversoMirando)

                    ' For a foreign-resident card whose face does not match the type, the front
                    ' becomes face A only when OCR flags it and the current face is a B face;
                    ' every other combination sets face B. Outside that case the OCR flag alone
                    ' chooses A or B.
                    If DocumentoProcesado.TipoDeDocumento <> ModDetectarTipoPorColores.TipoDocumentoPorCara(DocumentoProcesado.TipoDeDocumentoAnverso) AndAlso
                         DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Extranjero Then

                        If anversoMirando AndAlso ModDetectarTipoDocumento.EsCaraB(DocumentoProcesado.TipoDeDocumentoAnverso) Then
                            DocumentoProcesado.TipoDeDocumentoAnverso = ModDetectarTipoPorColores.Cara_A_PorTipoDocumento(DocumentoProcesado.TipoDeDocumento)

                        ElseIf Not anversoMirando AndAlso Not ModDetectarTipoDocumento.EsCaraB(DocumentoProcesado.TipoDeDocumentoAnverso) Then
                            DocumentoProcesado.TipoDeDocumentoAnverso = ModDetectarTipoPorColores.Cara_B_PorTipoDocumento(DocumentoProcesado.TipoDeDocumento)
                        Else

                            DocumentoProcesado.TipoDeDocumentoAnverso = ModDetectarTipoPorColores.Cara_B_PorTipoDocumento(DocumentoProcesado.TipoDeDocumento)

                        End If
                    ElseIf anversoMirando Then
                        DocumentoProcesado.TipoDeDocumentoAnverso = ModDetectarTipoPorColores.Cara_A_PorTipoDocumento(DocumentoProcesado.TipoDeDocumento)
                    Else
                        DocumentoProcesado.TipoDeDocumentoAnverso = ModDetectarTipoPorColores.Cara_B_PorTipoDocumento(DocumentoProcesado.TipoDeDocumento)
                    End If
                End If

                Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ModComponenteGdPicture.ImagenCaraA, 0)

                ' The back handle is released only when it is not 0, the sentinel set earlier.
                ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ModComponenteGdPicture.ImagenCaraA)
                If ModComponenteGdPicture.ImagenCaraB <> 0 Then ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ModComponenteGdPicture.ImagenCaraB)


                Return Resultado
            Else


                ' Two-face path: the back is loaded into the module field. If that fails, both
                ' handles are released before returning.
                ModComponenteGdPicture.ImagenCaraB = oGdPictureImaging.CreateGdPictureImageFromFile(DocumentoProcesado.RutaImagenReverso)


                If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
                    Resultado.Codigo = EResultado.ErrorImagen
                    Resultado.Texto = oGdPictureImaging.GetStat.ToString
                    ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ModComponenteGdPicture.ImagenCaraA)
                    ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ModComponenteGdPicture.ImagenCaraB)
                    Return Resultado
                End If

                FiltroImagen.Ajustar_300Dpi(ModComponenteGdPicture.ImagenCaraB)


                ' Cheques, barcode types and forced types keep their stored faces; only
                ' auto-detected documents run two-image pattern detection.
                If DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Cheque OrElse
                    DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.CodigoBarras1D OrElse
                    DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.CodigoBarrasDataMatrix OrElse
                    DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.CodigoBarrasPDF417 OrElse
                    DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.CodigoBarrasQR OrElse
                    ModProcesarDocumentos.glObtenerTipoDocEspecifico <> obmezaTipoDocumento.Desconocido Then

                Else
                    Resultado = DetectarTipoPatron(Documento, ModComponenteGdPicture.ImagenCaraA, ModComponenteGdPicture.ImagenCaraB)

                    If Resultado.Codigo = EResultado.Correcto Then
                        If Documento.TipoDeDocumento = ModProcesarDocumentos.glObtenerTipoDocEspecifico OrElse
                            ModProcesarDocumentos.glObtenerTipoDocEspecifico = obmezaTipoDocumento.Desconocido OrElse
                               ModProcesarDocumentos.glObtenerTipoDocEspecifico = obmezaTipoDocumento.NoEsDocumentodeIdentidad Then

                            DocumentoProcesado.TipoDeDocumentoAnverso = Documento.TipoDeDocumentoAnverso
                            DocumentoProcesado.TipoDeDocumentoReverso = Documento.TipoDeDocumentoReverso
                            DocumentoProcesado.TipoDeDocumento = ModDetectarTipoPorColores.TipoDocumentoPorCara(DocumentoProcesado.TipoDeDocumentoAnverso)
                        End If
                    End If


                    ' A non-document releases both images and returns Correcto without reading.
                    If DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.NoEsDocumentodeIdentidad Then
                        ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ModComponenteGdPicture.ImagenCaraA)
                        ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(ModComponenteGdPicture.ImagenCaraB)
                        Resultado.Codigo = EResultado.Correcto
                        Return Resultado
                    End If

                    ' If the front face does not belong to the type, or is a B face, both faces
                    ' are reset to the standard A/B pair for that type before reading.
                    If DocumentoProcesado.TipoDeDocumento <> ModDetectarTipoPorColores.TipoDocumentoPorCara(DocumentoProcesado.TipoDeDocumentoAnverso) OrElse
                        ModDetectarTipoDocumento.EsCaraB(DocumentoProcesado.TipoDeDocumentoAnverso) Then

                        DocumentoProcesado.TipoDeDocumentoAnverso = ModDetectarTipoPorColores.Cara_A_PorTipoDocumento(DocumentoProcesado.TipoDeDocumento)
                        DocumentoProcesado.TipoDeDocumentoReverso = ModDetectarTipoPorColores.Cara_B_PorTipoDocumento(DocumentoProcesado.TipoDeDocumento)

                    End If
                End If

                Resultado = ModProcesarDocumentos.ProcesarArchivo(DocumentoProcesado, ModComponenteGdPicture.ImagenCaraA, ModComponenteGdPicture.ImagenCaraB)

            End If

        Catch ex As Exception
            Resultado.Codigo = EResultado.General
            Resultado.Texto = ex.Message
        End Try

        ' Both module handles are released after the two-face read or an exception.
        oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
        oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraB)
        Return Resultado


    End Function


#End Region


    Friend Sub PruebasExternasPuntoCorte()
    End Sub


    Public Sub RegistrarAplicacionScanSnap()
        ' The only work is constructing ScanSnapDigitalizar and discarding it; whatever its
        ' constructor does is the whole effect.
        Dim escaner As New ScanSnapDigitalizar

    End Sub


    ''' <summary>
    ''' Runs detection only (glProcesarSoloDetectarTipoDoc is forced True after the globals are set)
    ''' on the stored file pair and reports through EsPasaporte whether the result is a passport.
    ''' The path checks, licence checks, loading and release follow ProcesarArchivo.
    ''' </summary>
    Public Function TodosSonPasaportes(ByRef EsPasaporte As Boolean) As IResultado Implements IProcesar.TodosSonPasaportes

        If Not EstadoLicencia.PermisoEjecutar Then Return New Resultado() With {.Codigo = EstadoLicencia.CodigoParaIntegrador, .Texto = EstadoLicencia.TextoParaIntegrador}

        Dim Resultado_ As New Resultado


        If IsNothing(Me.DocumentoProcesado) Then
            Resultado_.Codigo = EResultado.ErrorProcesar
            Resultado_.Texto = "No ha instanciado el Objeto de la propiedad Documento Procesado"
            Return Resultado_
        ElseIf String.IsNullOrEmpty(Me.DocumentoProcesado.RutaImagenAnverso) = True Then
            Resultado_.Codigo = EResultado.ErrorRutas
            Resultado_.Texto = "No ha indicado ninguna ruta del archivo a ser procesado en la DocumentoProcesado.propiedad RutaImagenAnverso"
            Return Resultado_
        ElseIf FileIO.FileSystem.FileExists(Me.DocumentoProcesado.RutaImagenAnverso) = False Then
            Resultado_.Codigo = EResultado.ErrorRutas
            Resultado_.Texto = "No se tiene acceso al archivo indicado en DocumentoProcesado.RutaImagenAnverso = " & Me.DocumentoProcesado.RutaImagenAnverso
            Return Resultado_
        End If

        If LeerAcuseDeRecibo = True And EstadoLicencia.LicenciaAdmiteAcusesRecibo = False Then
            Return New Resultado() With {
                .Codigo = EResultado.LicenseProblem,
                .Texto = "No dispone de licencia para Acuses de recibo"
            }
        End If


        Dim IDImagenCaraA = oGdPictureImaging.CreateGdPictureImageFromFile(DocumentoProcesado.RutaImagenAnverso)

        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            Me.DocumentosProcesados.Add(Me.DocumentoProcesado)
            Resultado_.Codigo = EResultado.ErrorImagen
            Resultado_.Texto = "No se ha podido cargar la imagen: " & oGdPictureImaging.GetStat.ToString
            Return Resultado_
        End If

        Dim IDImagenCaraB As Integer = -1

        If Not String.IsNullOrEmpty(Me.DocumentoProcesado.RutaImagenReverso) Then
            IDImagenCaraB = oGdPictureImaging.CreateGdPictureImageFromFile(DocumentoProcesado.RutaImagenReverso)
            If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
                Resultado_.Codigo = EResultado.ErrorImagen
                Resultado_.Texto = oGdPictureImaging.GetStat.ToString
                oGdPictureImaging.ReleaseGdPictureImage(IDImagenCaraA)
                Return Resultado_
            End If
        End If

        AsignarVariablesGlobalesComunesArchivoStream(IDImagenCaraA)
        ModComponenteGdPicture.ImagenCaraA = IDImagenCaraA
        ' Set after AsignarVariablesGlobalesComunesArchivoStream because that call copies
        ' AlProcesarDetectarTipoDocumentNoLeerDoc into the same global.
        ModProcesarDocumentos.glProcesarSoloDetectarTipoDoc = True

        Dim resultProceso As IResultado

        If EscanerObtenerVariosDocumentos = True Then
            resultProceso = ProcesarVariosElementos(IDImagenCaraA, IDImagenCaraB, True)

            ' Starts True and is cleared by any non-passport entry. An empty list leaves it True,
            ' and documents from earlier calls still in the list are counted too.
            EsPasaporte = True
            For Each Doc As IntnDocumentoIdentidad In DocumentosProcesados
                ' CType throws InvalidCastException if the list holds an IntnDocumentoIdentidad
                ' that is not a obmezaDocumentoIdentidad, for example one added through
                ' ArrayDocumentosProcesados.
                If CType(Doc, obmezaDocumentoIdentidad).TipoDeDocumento <> obmezaTipoDocumento.Pasaporte Then
                    EsPasaporte = False
                End If
            Next

        Else
            ' This branch only ever writes True, so the caller's starting value of EsPasaporte is
            ' what it gets back for a non-passport.
            resultProceso = ProcesarElemento(IDImagenCaraA, IDImagenCaraB)

            If DocumentoProcesado.TipoDeDocumento = obmezaTipoDocumento.Pasaporte Then
                EsPasaporte = True
            End If
        End If

        oGdPictureImaging.ReleaseGdPictureImage(ImagenCaraA)
        If IDImagenCaraB <> -1 Then
            oGdPictureImaging.ReleaseGdPictureImage(IDImagenCaraB)
        End If


        Return resultProceso

    End Function

End Class
