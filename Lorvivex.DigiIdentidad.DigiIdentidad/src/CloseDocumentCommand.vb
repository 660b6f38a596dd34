' Closes the document open in the Main window passed as the command parameter, and reports itself
' enabled only while Main.DocumentoAbierto equals 1.
Imports System.Windows.Input

Public Class CloseDocumentCommand
    Implements ICommand

    Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        ' A null parameter counts as enabled, and Execute ignores the same null, so nothing runs
        ' without a Main.
        If IsNothing(parameter) Then
            Return True
        End If
        Dim main As Main = parameter

        Return (main.DocumentoAbierto = 1)

    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        If IsNothing(parameter) Then
            Return
        End If
        Dim main As Main = parameter

        main.CerrarDocumento()

    End Sub

    ''' <summary>
    ''' Handlers are hooked to CommandManager.RequerySuggested, so WPF re-queries CanExecute
    ''' whenever it suggests a requery; raising the event just forces such a requery for every
    ''' command.
    ''' </summary>
    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(ByVal value As EventHandler)
            AddHandler CommandManager.RequerySuggested, value
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            RemoveHandler CommandManager.RequerySuggested, value
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event
End Class
