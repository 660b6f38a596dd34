Imports System.Windows
Imports System.Windows.Input
Public Class DarAltaManualCommand
    Implements ICommand
    Public Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged

    Public Sub Execute(ByVal parameter As Object) Implements System.Windows.Input.ICommand.Execute
        ' Needs a Main as parameter; unlike CanExecute, Nothing is not handled here.
        Dim mainParam As Main = CType(parameter, Main)
        mainParam.EditorDocIdentidad.MostrarBotonesBis(Windows.Visibility.Hidden)
        mainParam.EditorDocIdentidad.DescargarDocumento()
        mainParam.EditorDocIdentidad.ManejarAceptarCancelar(True) 'ésto debemos hacerlo porque en caso de mostrar el resultado del procesado automático de la imagen dentro del editor, se nos desactivan los botones Aceptar y Cancelar del editor
        ' Marks manual entry as running and disables every acquisition button, including this
        ' command's own.
        Main.EstoyProcesandoManual = True
        mainParam.btnDarDeAltaSinImagen.IsEnabled = False
        mainParam.btnObtenerDesdeArchivo.IsEnabled = False
        mainParam.btnObtenerDesdeCarpeta.IsEnabled = False
        mainParam.btnObtenerDesdeEscaner.IsEnabled = False
    End Sub
    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        'parameter Es el objeto Main que invoca este Command
        If IsNothing(parameter) Then Return True
        Dim mainParam As Main = CType(parameter, Main)
        ' Unavailable while file, folder or scanner processing runs; with no parameter it is
        ' always available.
        If mainParam.bEstoyProcesandoDesdeArchivo Or mainParam.bEstoyProcesandoDesdeCarpeta Or mainParam.bEstoyProcesandoDesdeEscaner Then
            Return False
        Else
            Return True
        End If
    End Function
End Class
