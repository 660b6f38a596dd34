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
    Inherits System.Windows.Controls.Ribbon.RibbonWindow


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

    ''' <summary>
    ''' RegisterWindowMessage returns the same message id for the same string in every process of
    ''' the session, always in the range 0xC000 to 0xFFFF, and returns 0 on failure. CharSet.Auto
    ''' binds to the Unicode entry point on NT-based Windows, so lpString is marshalled as UTF-16.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="RegisterWindowMessage", CharSet:=CharSet.Auto)>
    Private Shared Function RegisterWindowMessage(ByVal lpString As String) As UInteger
    End Function

    ''' <summary>
    ''' Loaded handler of the quick buttons: their tooltip shows also while the button is disabled.
    ''' </summary>
    Private Sub ConfigTip(sender As Object, e As RoutedEventArgs)
        ToolTipService.SetShowOnDisabled(CType(sender, DependencyObject), True)
    End Sub

End Class
