' Routed event arguments that carry a list of state strings, supplied together with the routed
' event.
Imports System.Windows

Friend Class AvisosRoutedEventArgs
    Inherits RoutedEventArgs

    Public Property EstadosAMostrar As List(Of String)

    Public Sub New(RoutedEvent As RoutedEvent, Estados As List(Of String))
        MyBase.New(RoutedEvent)
        Me.EstadosAMostrar = Estados
    End Sub
End Class
