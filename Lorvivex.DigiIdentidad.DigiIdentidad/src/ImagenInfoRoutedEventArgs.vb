' Routed event arguments that carry a VisorImagenesInfo. The constructor writes the backing
' property, and the private setter keeps the public property read-only to other code.
Imports System.Windows

Friend Class ImagenInfoRoutedEventArgs
    Inherits RoutedEventArgs

    Private Property _InformacionImagenes As VisorImagenesInfo
    Property InformacionImagenes As VisorImagenesInfo
        Get
            Return _InformacionImagenes
        End Get
        Private Set(value As VisorImagenesInfo)
            _InformacionImagenes = value
        End Set

    End Property

    Public Sub New(RoutedEvent As RoutedEvent, InfoImagenes As VisorImagenesInfo)
        MyBase.New(RoutedEvent)
        _InformacionImagenes = InfoImagenes
    End Sub
End Class
