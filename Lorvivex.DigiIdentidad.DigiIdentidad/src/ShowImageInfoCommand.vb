Imports System.Windows.Input

''' <summary>
''' Shows the details of the images on the viewer (paths, size, weight, format, resolution) in the
''' InformacionImagenCargada window, from the information the viewer last reported to the status
''' bar's panel.
''' </summary>
Public Class ShowImageInfoCommand
    Implements ICommand

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        If IsNothing(parameter) Then
            Return True
        End If
        Dim main As Main = parameter

        Return main.VisorDNI.TengoDocumentoCargado
    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        If IsNothing(parameter) Then
            Return
        End If
        Dim main As Main = parameter

        Dim ventana As New InformacionImagenCargada(main.PanelImagenInfo.InformacionImagen)
        ventana.Owner = main
        ventana.ShowDialog()
    End Sub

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
