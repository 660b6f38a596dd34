' Signals an already running process through three named, system-wide auto-reset events, one per
' source: scanner, file and folder. Each method opens or creates its event, sets it once and
' releases the handle.
Imports System.Threading

Public Class LanzadorDeEventos
    ''' <summary>
    ''' The Global\ prefix puts the names in the kernel's global namespace, reachable across
    ''' sessions. The listener must wait on exactly these names.
    ''' </summary>
    Private ReadOnly _nombreEventoDesdeEscaner As String = "Global\Lorvivex.DigiIdentidad.ComandoDigiIdentidad.DesdeEscaner"
    Private ReadOnly _nombreEventoDesdeArchivo As String = "Global\Lorvivex.DigiIdentidad.ComandoDigiIdentidad.DesdeArchivo"
    Private ReadOnly _nombreEventoDesdeCarpeta As String = "Global\Lorvivex.DigiIdentidad.ComandoDigiIdentidad.DesdeCarpeta"
    Private _isnewDesdeEscaner As Boolean
    Private _isnewDesdeArchivo As Boolean
    Private _isnewDesdeCarpeta As Boolean

    Public Sub LanzarProcesarDesdeEscaner()
        Using startEventHandle As New EventWaitHandle(False, EventResetMode.AutoReset, _nombreEventoDesdeEscaner, _isnewDesdeEscaner)
            ' The event auto-resets, so Set releases one waiter. If no other process holds the
            ' event open, disposing this only handle destroys it and the signal is lost.
            startEventHandle.Set()
        End Using
    End Sub

    Public Sub LanzarProcesarDesdeArchivo()
        Using startEventHandle As New EventWaitHandle(False, EventResetMode.AutoReset, _nombreEventoDesdeArchivo, _isnewDesdeArchivo)
            startEventHandle.Set()
        End Using
    End Sub

    Public Sub LanzarProcesarDesdeCarpeta()
        Using startEventHandle As New EventWaitHandle(False, EventResetMode.AutoReset, _nombreEventoDesdeCarpeta, _isnewDesdeCarpeta)
            startEventHandle.Set()
        End Using
    End Sub
End Class
