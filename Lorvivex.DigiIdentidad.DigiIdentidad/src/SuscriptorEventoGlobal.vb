' Lets other processes start scanner, folder or file processing in the main window through three
' machine-wide named auto-reset events. Each event is registered with the thread pool for a single
' wait with no timeout. When an event is signalled, its callback runs on a pool thread. If the
' matching Main command can execute, the callback queues that command's Execute on the UI
' dispatcher with mainWindow, and it then registers the wait again. Nothing listens until
' Suscribir is called.
Imports System.Windows
Imports System.Windows.Threading
Imports Lorvivex.DigiIdentidad.Core

Public Class SuscriptorEventoGlobal

    Private Const EVENTODESDEESCANER As String = "Global\Lorvivex.DigiIdentidad.ComandoDigiIdentidad.DesdeEscaner"
    Private Const EVENTODESDECARPETA As String = "Global\Lorvivex.DigiIdentidad.ComandoDigiIdentidad.DesdeCarpeta"
    Private Const EVENTODESDEARCHIVO As String = "Global\Lorvivex.DigiIdentidad.ComandoDigiIdentidad.DesdeArchivo"

    Private Property callbackProcesarDesdeEscaner As New System.Threading.WaitOrTimerCallback(AddressOf ProcesarDesdeEscanner)
    Private Property callbackProcesarDesdeCarpeta As New System.Threading.WaitOrTimerCallback(AddressOf ProcesarDesdeCarpeta)
    Private Property callbackProcesarDesdeArchivo As New System.Threading.WaitOrTimerCallback(AddressOf ProcesarDesdeArchivo)

    Private Property isnew As Boolean
    ''' <summary>
    ''' Each handle opens the named event if it already exists, or creates it unsignalled. All three
    ''' pass the same isnew, so it reflects only the last handle created.
    ''' </summary>
    Private Property WaitHandleEscaner As New System.Threading.EventWaitHandle(False, System.Threading.EventResetMode.AutoReset, EVENTODESDEESCANER, isnew)
    Private Property WaitHandleCarpeta As New System.Threading.EventWaitHandle(False, System.Threading.EventResetMode.AutoReset, EVENTODESDECARPETA, isnew)
    Private Property WaitHandleArchivo As New System.Threading.EventWaitHandle(False, System.Threading.EventResetMode.AutoReset, EVENTODESDEARCHIVO, isnew)

    Private mainWindow As Main

    Sub New(main As Main)
        Me.mainWindow = main
    End Sub

    Public Sub Suscribir()
        SuscribirEscaner()
        SuscribirCarpeta()
        SuscribirArchivo()
    End Sub

    Private Sub SuscribirEscaner()
        ' Timeout -1 waits forever, and executeOnlyOnce True lets the callback fire once per
        ' registration, which is why every callback registers again.
        System.Threading.ThreadPool.RegisterWaitForSingleObject(WaitHandleEscaner, callbackProcesarDesdeEscaner, Nothing, -1, True)
    End Sub
    Private Sub SuscribirCarpeta()
        System.Threading.ThreadPool.RegisterWaitForSingleObject(WaitHandleCarpeta, callbackProcesarDesdeCarpeta, Nothing, -1, True)
    End Sub
    Private Sub SuscribirArchivo()
        System.Threading.ThreadPool.RegisterWaitForSingleObject(WaitHandleArchivo, callbackProcesarDesdeArchivo, Nothing, -1, True)
    End Sub

    ''' <summary>
    ''' Delegates bound to the shared command instances. The dispatcher invokes them with mainWindow
    ''' as the command parameter.
    ''' </summary>
    Private ReadOnly ActionProcesarDesdeEscanner As Action(Of Main) = AddressOf Main.ProcesarEscanerCommand.Execute
    Private ReadOnly ActionProcesarDesdeCarpeta As Action(Of Main) = AddressOf Main.ProcesarCarpetaCommand.Execute
    Private ReadOnly ActionProcesarDesdeArchivo As Action(Of Main) = AddressOf Main.ProcesarArchivoCommand.Execute


    Public Sub ProcesarDesdeEscanner(o As Object, b As Boolean)
        ' CanExecute is evaluated on the pool thread. When it returns False, the signal is dropped
        ' rather than deferred.
        If Main.ProcesarEscanerCommand.CanExecute(mainWindow) Then
            Application.Current.Dispatcher.BeginInvoke(ActionProcesarDesdeEscanner, DispatcherPriority.Normal, New Object() {mainWindow})
        End If
        ' Registers again after every signal, even when the command was skipped, so later signals
        ' are still caught.
        SuscribirEscaner()
    End Sub
    Public Sub ProcesarDesdeCarpeta(o As Object, b As Boolean)
        If Main.ProcesarCarpetaCommand.CanExecute(mainWindow) Then
            Application.Current.Dispatcher.BeginInvoke(ActionProcesarDesdeCarpeta, DispatcherPriority.Normal, New Object() {mainWindow})
        End If
        SuscribirCarpeta()
    End Sub
    Private Sub ProcesarDesdeArchivo(state As Object, timedOut As Boolean)
        If Main.ProcesarArchivoCommand.CanExecute(mainWindow) Then
            Application.Current.Dispatcher.BeginInvoke(ActionProcesarDesdeArchivo, DispatcherPriority.Normal, New Object() {mainWindow})
        End If
        SuscribirArchivo()
    End Sub

End Class
