' Implements the receipt-acknowledgement mode of the main ribbon window. On setup, the code reads
' the saved configuration and shows either the receipt selector or the identity-document split
' button. In receipt mode it picks a default model and puts the editor into that mode. Models are
' loaded once from a lazily created OMR instance and cached, so the startup path and the selector
' click share one list. EstablecerSeleccion keeps the selector's image, label and tooltip and
' AcuseReciboSeleccionado in step. The file also holds passport detection, the initialization hook
' and option saving when the ribbon minimizes.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports Lorvivex.DigiIdentidad.Core
Imports Microsoft.Windows.Controls.Ribbon
Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.DigiIdentidad.My
Imports Lorvivex.DigiIdentidad.LOPD
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports GdPicture
Imports Lorvivex.DigiIdentidad
Imports Lorvivex.DigiIdentidad.Hoteles
Imports Lorvivex.DigiIdentidad.Repositorio
Imports System.Windows.Threading


Partial Public Class Main
    Inherits RibbonWindow

#Region "Cosas de Acudes de Recibo"

    Private Property CurrentConfig As AcuseReciboConfigVM
    Private Property AcuseReciboController As New ConfiguracionDigiIdentidadAcuseRecibo
    ''' <summary>
    ''' Cache filled by GetModelos on first use; in this file it is never cleared, so later calls
    ''' reuse the same list.
    ''' </summary>
    Private Property AcuseReciboModelos As List(Of AcuseRecibo)
    Public Property AcuseReciboUltimaInfoSolicitada As New AcuseReciboInfo
    ' Ultima información que ha sido procesada en el visor de Acueses de Recibo
    Public Property AcuseReciboSeleccionado As AcuseRecibo
    ''' <summary>
    ''' Created on demand by GetModelos, only when the cache is still empty.
    ''' </summary>
    Private Property OMR As Lorvivex.DigiIdentidad.OMR.Acuses.OMR

    ''' <summary>
    ''' Configures the window from the saved settings, so it must run before the selector or editor
    ''' are used in receipt mode.
    ''' </summary>
    Private Sub EstablecerEstadoInicialAcusesRecibo()
        Dim VisibilityController = New RibbonVisibilityController

        CurrentConfig = AcuseReciboController.Load
        ' ======= Cargamos el ajuste de acudes de recibo desde configuración a esta pantalla ========
        If CurrentConfig.AcuseReciboActivado Then ' Si está activado
            AcuseReciboSelector.Visibility = System.Windows.Visibility.Visible
            btnObtenerTipoDOCSplit_VisibilityContainer.Visibility = System.Windows.Visibility.Collapsed

            VisibilityController.ConfigurarParaAcuseRecibo(Me)

            ' ======= Cargamos el acuse que usaremos en el comparador de imágenes con el que por defecto ha establecido el usuario en configuración ========
            Dim lModelos = GetModelos()
            If IsNothing(lModelos) Then lModelos = New List(Of AcuseRecibo)
            Dim loModeloPorDefecto As AcuseRecibo = Nothing
            ' SingleOrDefault gives Nothing when no model matches the configured Id and throws if
            ' two models share that Id.
            loModeloPorDefecto = (From x In lModelos
                                  Where x.Id = CurrentConfig.TipoAcusePorDefecto
                                  ).SingleOrDefault

            ' Ponemos el modelo por defecto a alguno del origen de datos, si no hay coincidencia de identificador.
            If IsNothing(loModeloPorDefecto) Then
                ' With an empty model list this stays Nothing: the editor still enters receipt
                ' mode with Nothing, and the selector keeps whatever it showed before.
                loModeloPorDefecto = lModelos.FirstOrDefault
            End If

            EditorDocIdentidad.EntrarEnModoAcudeDeRecibo(loModeloPorDefecto)
            ' Establecemos el modelo de acude por defecto en el comparador de imágenes
            VisorDNI.MostrarSoloVisor1()

            If Not IsNothing(loModeloPorDefecto) Then
                EstablecerSeleccion(loModeloPorDefecto)
            End If
        Else ' Si no está activado
            AcuseReciboSelector.Visibility = System.Windows.Visibility.Collapsed
            btnObtenerTipoDOCSplit_VisibilityContainer.Visibility = System.Windows.Visibility.Visible

            EditorDocIdentidad.SalirDeModoAcudeDeRecibo()

            ' Scanning identity documents needs the scan permission and an autoprocess state other
            ' than NoAutoProcesar.
            Dim lSePodura = Me.DigiIdentidad.Configuracion.ComprobarPermisoEscanIdentidad() _
            AndAlso Not EstadoAutoprocesar.NoAutoProcesar

            ' Either condition is enough: permission true with autoprocessing blocked still allows
            ' scanning if ModoAcuseRecibo returns True.
            Dim lPodemosEscanear As Boolean = lSePodura OrElse ModoAcuseRecibo()
            VisibilityController.ConfigurarParaDocumentosIdentidad(Me, lPodemosEscanear)
        End If
    End Sub

    Private Sub AcuseReciboSelector_Click(sender As Object, e As RoutedEventArgs)
        Dim lModelos = GetModelos()
        If IsNothing(lModelos) Then lModelos = New List(Of AcuseRecibo)

        ' The configuration is read again on every click, so changes saved elsewhere are picked
        ' up. The same duplicate-Id throw applies to the query below.
        CurrentConfig = AcuseReciboController.Load
        ' Determinamos el valor seleccionado.
        Dim loValorPorDefecto = (From x In lModelos
                                 Where x.Id = CurrentConfig.TipoAcusePorDefecto
                                 ).SingleOrDefault

        ' The dialog is seeded with the current selection, not with the configured default.
        Dim loVentana = New WinSeleccionarAcuseRecibo(lModelos, AcuseReciboSeleccionado)

        ' ShowDialog blocks until the window closes. A Nothing ValorSeleccionado, as when the user
        ' closes without choosing, leaves the selection unchanged.
        loVentana.ShowDialog()
        Dim loObjetoSeleccionado = loVentana.ValorSeleccionado
        ' ahora mismo en loObjetoSeleccionado está el acude de recibo que nos ha elegido el usuario.
        If Not IsNothing(loObjetoSeleccionado) Then
            EstablecerSeleccion(loObjetoSeleccionado)

            EditorDocIdentidad.EntrarEnModoAcudeDeRecibo(loObjetoSeleccionado)

        End If

    End Sub

    ''' <summary>
    ''' If LoadModels returns Nothing, the cache stays Nothing and the next call tries to load
    ''' again; both callers replace Nothing with an empty list.
    ''' </summary>
    Private Function GetModelos() As List(Of AcuseRecibo)
        If Not IsNothing(AcuseReciboModelos) Then
            Return AcuseReciboModelos
        End If

        If IsNothing(OMR) Then
            OMR = New Lorvivex.DigiIdentidad.OMR.Acuses.OMR
        End If

        AcuseReciboModelos = OMR.LoadModels()
        Return AcuseReciboModelos

    End Function

    ''' <summary>
    ''' Dereferences elto directly, so callers must pass a non-Nothing model; both callers in this
    ''' file check this first.
    ''' </summary>
    Private Sub EstablecerSeleccion(ByVal elto As AcuseRecibo)
        Dim laImagen As ImageSource = elto.Image

        AcuseReciboSelector.LargeImageSource = laImagen
        AcuseReciboSelector.ToolTip = elto.Name
        AcuseReciboSeleccionado = elto
        AcuseReciboSelector.Label = elto.Name
    End Sub
#End Region

#Region "Escuchar mensajes Windows"
    ''' <summary>
    ''' registerMessage is called before setHook.
    ''' </summary>
    Private Sub VentanaPrincipal_Initialized(sender As Object, e As RoutedEventArgs)
        registerMessage()
        setHook()
    End Sub
#End Region

#Region "Documentación de Pasaportes"

    Public Function SonPasaportes(ByVal RutaArch As String, ByRef Espasaporte As Boolean) As Resultado
        Dim laRes As New Resultado
        Dim lDigi As New ntnIdentidad
        lDigi.Procesar.DocumentoProcesado = New ntnDocumentoIdentidad
        lDigi.Procesar.DocumentoProcesado.RutaImagenAnverso = RutaArch
        lDigi.Procesar.ObtenerFoto = False
        lDigi.Procesar.ObtenerFirma = False
        lDigi.Procesar.sBackgroundWorker = Nothing
        lDigi.Procesar.EscanerObtenerSoloUnaCara = OpcionesDigitalizacion.Default.DigitalizacionUnaCara
        lDigi.Procesar.EscanerObtenerVariosDocumentos = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentos
        lDigi.Procesar.EscanerObtenerVariosDocumentosCalidad = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentosCalidad
        lDigi.Procesar.ProcesarTipoDocEspecifico = ntnTipoDocumento.Desconocido
        lDigi.Procesar.AlProcesarDetectarTipoDocumentNoLeerDoc = True
        Return lDigi.Procesar.TodosSonPasaportes(Espasaporte)
    End Function

#End Region

    ''' <summary>
    ''' Skipped until the window has loaded. The save runs on a thread-pool task that is not
    ''' awaited, so the cursor returns to Arrow as soon as the task is queued.
    ''' </summary>
    Private Sub OnRibbonMinimizeChanged()
        If Not Me.IsLoaded Then Return
        Mouse.OverrideCursor = Cursors.Wait
        Task.Factory.StartNew(Sub()
                                  OpcionesVentana.Default.Save()
                              End Sub)
        Mouse.OverrideCursor = Cursors.Arrow
    End Sub

    Public Sub ActualizarVentanaMain()

        Dim lwin As New Lorvivex.DigiIdentidad.DigiIdentidad.VentanaMensajeEspera
        lwin.Show()

        lwin.Close()
    End Sub

End Class
