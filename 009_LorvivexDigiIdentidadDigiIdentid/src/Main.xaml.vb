Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Integracion.SVED.Nexo
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports WPFLocalizeExtension.Engine
Imports System.Runtime.InteropServices
Imports System.Windows.Input
Imports System.Windows.Interop
Imports System.Resources
Imports System.IO
Imports System.IO.Packaging
Imports System.ComponentModel
Imports System.Windows.Controls.Primitives
Imports Microsoft.Windows.Controls.Ribbon
Imports System.Windows.Markup

Partial Public Class Main
    Inherits Microsoft.Windows.Controls.Ribbon.RibbonWindow


#Region " Campos "


#Region " Estaticos "

    Const TOKEN_IDENTIFICACION_CARPETAS As String = "B9414DC73C294F"

    '   Para alta Manual

    '   No se usa porque al pasar a maximizar centrado el ancho siemrpe va
    '   bien, el alto falla en el máximo de pantalla, adaptarse a toda pantalla
    '   no es buena idea porque la barra de windows tapa la parte baja.
    Private Shared _AnchoVentanaMain As Double
    Private Shared _AltoVentanaMain As Double

    ''' <summary>
    ''' Shared events keep their handlers in a static delegate. A handler added by one Main instance
    ''' keeps that instance alive and keeps receiving raises from any instance until RemoveHandler
    ''' runs. Being Private, these events can only be raised and subscribed to inside Main.
    ''' </summary>
    Private Shared Event ListaPerfilesActualizada As ListaPerfilesActualizadaEventHandler
    Private Shared Event NoEjecutarPasaporte As NoEjecutarPasaporteEventHandler
    Private Shared Event EjecutarPasaporte As EjecutarPasaporteEventHandler
    Private Shared Event PerfilColoresCargado As PerfilColoresCargadoEventHandler ' Precisa de Delegado de evento, porque pasa argumentos.

#End Region

#Region " Campos generales "

    '------------------------------
    ' INICIO PROCESANDO ESCANER
    '------------------------------

    Dim printHelper As PrintDocumentsHelper

    ''' <summary>
    ''' BackgroundWorker runs DoWork on a pool thread. ProgressChanged and RunWorkerCompleted come
    ''' back to the thread that called RunWorkerAsync when that thread has a synchronization
    ''' context, such as the WPF UI thread. Calling RunWorkerAsync while IsBusy is True throws
    ''' InvalidOperationException, so each worker carries one job at a time.
    ''' </summary>
    Dim _backgroundWorker As BackgroundWorker
    Dim _backgroundWorkerEscaner As BackgroundWorker
    Dim _backgroundWorkerEscanerSinProc As BackgroundWorker

#End Region

#Region " Campos consultar carpetas "

    ' Carpetas


#End Region

#Region " Campos Acuse de Recibo "

    ' Posiblemente se esta acumulando demasiadas cosas
    ''' <summary>
    ''' A WindowInteropHelper's Handle is IntPtr.Zero until the window's HWND exists, after
    ''' SourceInitialized, unless EnsureHandle is called first. Anything that hooks or posts to this
    ''' window must run after that point.
    ''' </summary>
    Dim _interopHelper As WindowInteropHelper
    ''' <summary>
    ''' UInteger matches the UINT that RegisterWindowMessage returns. 0 is that function's failure
    ''' value and is never a registered message id.
    ''' </summary>
    Dim _idMessage As UInteger

    ' Variables de estado.
    Private _EstoyProcesandoDudosos As Boolean
    ' Contiene un resumen de la carpeta a procesar.
    Private _ResultadoAutoProcesarCarpeta As ResultadoAutoProcesar

    ' Cola noMovidos para el ordenado de archivos repetidos.
    Dim _listaArchivosNoMovidos As List(Of FileSystemEventArgs)
    ' Variables temporales.
    Dim _nombreArchivo, _directoriowather, _directorioAnt As String
    ' Variable de debug:

#End Region

#End Region

#Region " Cambios en varables para Acuse de Recibo "
    ' Controlador de configuraciones:
    ' Tendremos una serie de modelos cargados en memoria.
    ' Ultima informacion de acuse de recibo que se ha solicitado.
    ' Modelo de acuse de recibo seleccionado.
    ' Instancia de OMR multihilo.

#End Region

#Region " Controles del formulario "

    ''' <summary>
    ''' These WithEvents fields are Nothing until assigned. Their Handles clauses are attached at
    ''' the moment of assignment, so a handler never fires for a control before its field is set.
    ''' </summary>
    Friend WithEvents VentanaPrincipal As Main

    Friend WithEvents Ribbon1 As Microsoft.Windows.Controls.Ribbon.Ribbon
    Friend WithEvents cmdRapidoProcesarDesdeEscaner As System.Windows.Controls.Button
    Friend WithEvents imgRapidoProcesarDesdeEscaner As System.Windows.Controls.Image
    Friend WithEvents cmdDigitalizarSinProcesarCommand As System.Windows.Controls.Button
    Friend WithEvents imgRapidoDigitalizarSinProcesar As System.Windows.Controls.Image
    Friend WithEvents cmdProcesarCarpetaCommand As System.Windows.Controls.Button
    Friend WithEvents TxtBuscarQuickAccestoolBar As Microsoft.Windows.Controls.Ribbon.RibbonTextBox
    Friend WithEvents cmdOpenDocumentCommand As System.Windows.Controls.Button
    Friend WithEvents RibbonAplicationArchivo As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonApplicationMenuItemAbrir As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents MenuGuardar As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents RibbonApplicationMenuItemGuardarComo As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents RibbonApplicationMenuItemInformacion As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents RibbonApplicationMenuItemImprimir As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents PrintAll As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents PrintOnlyImages As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents RibbonApplicationMenuItemCerrar As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents InformationPlaceHolder As System.Windows.Controls.WrapPanel
    Friend WithEvents BtnMostrarOpciones As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonMostrarManual As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonAcercaDe As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonSalir_Click As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Incio As Microsoft.Windows.Controls.Ribbon.RibbonTab
    Friend WithEvents AcuseReciboSelector As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnObtenerTipoDOCSplit_VisibilityContainer As System.Windows.Controls.ContentControl
    Friend WithEvents BtnObtenerTipoDOCSplit As Microsoft.Windows.Controls.Ribbon.RibbonSplitButton
    Friend WithEvents btnTipoDoc_Automatico As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_Dni As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_eDni As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_eDni30 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_DniAntiguo As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_Pasaporte As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_PermisoResidencia As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_NIe As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_NIeAntiguo As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_PermisoConducir As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_Extranjero As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_Cheque As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnObtenerTipoDOCSplit_CodBarras As Microsoft.Windows.Controls.Ribbon.RibbonSplitButton
    Friend WithEvents RGalley As Microsoft.Windows.Controls.Ribbon.RibbonGallery
    Friend WithEvents RGalleyCat As Microsoft.Windows.Controls.Ribbon.RibbonGalleryCategory
    Friend WithEvents btnTipoDoc_CodBarras_1D As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_CodBarras_DataMatrix As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_CodBarras_PDF417 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnTipoDoc_CodBarras_Qr As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnTipoDocAcuseRecibo As Microsoft.Windows.Controls.Ribbon.RibbonSplitButton
    Friend WithEvents btnTipoDoc_Temp As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnObtenerDesdeEscaner As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnObtenerDesdeCarpeta As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnObtenerDesdeArchivo As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnDarDeAltaSinImagen As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnProcesarDudosos As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents btnCancelarProcesando As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonGroupDigitalizar As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents TxtNumDocDigitalizar As Microsoft.Windows.Controls.Ribbon.RibbonTextBox
    Friend WithEvents btnDigitalizarDoc As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonGroupArchivo As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents TxtBuscar As Microsoft.Windows.Controls.Ribbon.RibbonTextBox
    Friend WithEvents Abrir As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton1 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonGroupVer As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonAnterior As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonSiguiente As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonGroupEditar As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents BtnRotateAmbasCarasSplit As Microsoft.Windows.Controls.Ribbon.RibbonSplitButton
    Friend WithEvents RibbonButtonRotate90 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonRotate180 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonRotate270 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents cmdAlternarCaras As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnHacerOCR As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnHacerOMR As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonDiccionarios As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Ver As Microsoft.Windows.Controls.Ribbon.RibbonTab
    Friend WithEvents RibbonGroupImagenes As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents BtnVerAnverso As System.Windows.Controls.RadioButton
    Friend WithEvents BtnVerReverso As System.Windows.Controls.RadioButton
    Friend WithEvents BtnVerDosCaras As System.Windows.Controls.RadioButton
    Friend WithEvents BtnVerFotoYFirma As Microsoft.Windows.Controls.Ribbon.RibbonToggleButton
    Friend WithEvents RibbonGroupDocumentos As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonVerAnterior As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonDocumentoSiguiente As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonGroupColorTerapia As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents CmbPerfiles As NtnComboBox
    Friend WithEvents RibbonToolTipPerfilDeColores As Microsoft.Windows.Controls.Ribbon.RibbonToolTip
    Friend WithEvents TextBlockPerfilDeColores As System.Windows.Controls.TextBlock
    Friend WithEvents RibbonTabEditar As Microsoft.Windows.Controls.Ribbon.RibbonTab
    Friend WithEvents RatonPuntero As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents PunteroNada As Microsoft.Windows.Controls.Ribbon.RibbonRadioButton
    Friend WithEvents LabelCursor As System.Windows.Controls.Label
    Friend WithEvents PunteroArrastre As Microsoft.Windows.Controls.Ribbon.RibbonRadioButton
    Friend WithEvents LabelArrastre As System.Windows.Controls.Label
    Friend WithEvents Selection As Microsoft.Windows.Controls.Ribbon.RibbonRadioButton
    Friend WithEvents TextBlockSeleccionar As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlockPermiteSelecionarUnAreaDeLa As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlockParaExtraerLaFoto As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlockOParaLaLecturaDecodigos As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlockSiEstaActivadaLaOpción As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlockLosArchivosSonDejadosEn As System.Windows.Controls.TextBlock
    Friend WithEvents LabelSeleccionar As System.Windows.Controls.Label
    Friend WithEvents AreaZoom As Microsoft.Windows.Controls.Ribbon.RibbonRadioButton
    Friend WithEvents LabelAreaZoom As System.Windows.Controls.Label
    Friend WithEvents Area As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents BtnEliminarAreas_Anverso As Microsoft.Windows.Controls.Ribbon.RibbonSplitButton
    Friend WithEvents BtnEliminarArea_Anverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnEliminarAreaSeleccionada_Anverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnEliminarAreas_Reverso As Microsoft.Windows.Controls.Ribbon.RibbonSplitButton
    Friend WithEvents BtnEliminarArea_Reverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnEliminarAreaSeleccionada_Reverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnAutodetectarAreas As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Recortar As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents BtnRecortar As Microsoft.Windows.Controls.Ribbon.RibbonSplitButton
    Friend WithEvents BtnCropAmbas As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnCropAnverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnCropREverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Extraer As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents BtnObtenerDocumentos As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents TextBlockExtraerDocumenrtos As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlockEsteBotonEstara As System.Windows.Controls.TextBlock
    Friend WithEvents RunTextBlockYUnaVezHecho As System.Windows.Documents.Run
    Friend WithEvents RunTextBlockYDespuesDeRealizar As System.Windows.Documents.Run
    Friend WithEvents BtnCropFoto As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents TextBlockMedianteEsteBoton As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlockSePodraExtraer As System.Windows.Controls.TextBlock
    Friend WithEvents BtnCropFirma As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents TextBlockExtraerFirma As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlockMedianteEsteBotonSiSe As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlockSePodraExtraerEsaArea As System.Windows.Controls.TextBlock
    Friend WithEvents RibbonGroupRotar As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents BtnRotateAnverso As Microsoft.Windows.Controls.Ribbon.RibbonSplitButton
    Friend WithEvents RibbonButtonClickRotate90Anverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonClickRotate180Anverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonClickRotate270Anverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnRotateReverso As Microsoft.Windows.Controls.Ribbon.RibbonSplitButton
    Friend WithEvents RibbonButtonClickRotate90Reverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonClickRotate180Reverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonClickRotate270Reverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnRotateAmbasCarasSplit2 As Microsoft.Windows.Controls.Ribbon.RibbonSplitButton
    Friend WithEvents RibbonButtonClickRotate90 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonClickRotate180 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButtonClickRotate270 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Alternar As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents cmdAlternarCaras2 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Enderezar As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents SplitEndezar_Ambos As Microsoft.Windows.Controls.Ribbon.RibbonSplitButton
    Friend WithEvents BtnEnderar_Ambos As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnEnderezar_Anverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents BtnEnderezar_Reverso As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Lectura As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents BtnHacerOCR2 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents MainContentControl As System.Windows.Controls.ContentControl
    Friend WithEvents PanelCentral As System.Windows.Controls.DockPanel
    Friend WithEvents ImgInfoImagen As System.Windows.Controls.Image
    Friend WithEvents PanelImagenInfo As UsrCtrlImagenInfo
    ''' <summary>
    ''' WPF controls belong to the UI thread. Setting this bar or TextoBarraEstado from DoWork or
    ''' another pool thread throws InvalidOperationException, so updates have to go through
    ''' ProgressChanged or the Dispatcher.
    ''' </summary>
    Friend WithEvents progressBar As System.Windows.Controls.ProgressBar
    Friend WithEvents TextoBarraEstado As System.Windows.Controls.TextBlock
    Friend WithEvents PanelAvisos As UsrCtrlAvisos
    Friend WithEvents ContenedorCentral As System.Windows.Controls.DockPanel
    Friend WithEvents ContenedorDatos As System.Windows.Controls.DockPanel
    Friend WithEvents EditorDocIdentidad As UsrCtrlDocIdentidadVertical
    Friend WithEvents ContenedorVisorGDPicture As System.Windows.Controls.DockPanel
    Friend WithEvents VisorDNI As UsrCtrlVisorDNIVertical
    Friend WithEvents taskBarItem As System.Windows.Shell.TaskbarItemInfo
    ''' <summary>
    ''' Thumbnail toolbar buttons appear only on Windows 7 and later, and a window can have at most
    ''' seven of them. On older Windows the TaskbarItemInfo settings are ignored.
    ''' </summary>
    Friend WithEvents ThumbButtonInfoDigitalizarCarpetaSinProcesar As System.Windows.Shell.ThumbButtonInfo
    Friend WithEvents ThumbButtonInfoProcesarDesdeEscaner As System.Windows.Shell.ThumbButtonInfo

#End Region

    ''' <summary>
    ''' RegisterWindowMessage returns the same message id for the same string in every process of
    ''' the session, always in the range 0xC000 to 0xFFFF, and returns 0 on failure. CharSet.Auto
    ''' binds to the Unicode entry point on NT-based Windows, so lpString is marshalled as UTF-16.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="RegisterWindowMessage", CharSet:=CharSet.Auto)>
    Private Shared Function RegisterWindowMessage(ByVal lpString As String) As UInteger
    End Function

End Class
