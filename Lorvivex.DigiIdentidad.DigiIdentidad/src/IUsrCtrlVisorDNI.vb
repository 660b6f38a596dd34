Imports System.Windows

''' <summary>
''' The image viewer as FactoriaUserControls hands it out: the events it raises to the window.
''' </summary>
Friend Interface IUsrCtrlVisorDNI
    Event ErrorLoadingImage As RoutedEventHandler
    Event ActualizaImagenInfo As Action(Of Object, ImagenInfoRoutedEventArgs)
End Interface
