Imports System.Windows
Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization

''' <summary>
''' Swaps the front and back images of the document open in the editor, for when they were taken
''' the wrong way round; CarasAlternadas records the swap and the editor's warnings show it.
''' </summary>
Public Class AlternarCarasCommand
    Implements ICommand

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        If IsNothing(parameter) Then
            Return True
        End If
        Dim main As Main = parameter

        Dim documento = main.EditorDocIdentidad.ObtenerDocumento()
        Return documento IsNot Nothing AndAlso Not String.IsNullOrEmpty(documento.RutaImagenAnverso)
    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        If IsNothing(parameter) Then
            Return
        End If
        Dim main As Main = parameter

        Dim documento As ntnDocumentoIdentidad = main.EditorDocIdentidad.ObtenerDocumento()
        If String.IsNullOrEmpty(documento.RutaImagenReverso) Then
            MessageBox.Show(LocalizeResources.GetString(ResourceKeys.AlternarCarasCommand_Execute_msgBoxElDocumento))
            Return
        End If
        If MessageBox.Show(LocalizeResources.GetString(ResourceKeys.AlternarCarasCommand_Execute_msgBoxAlternar), String.Empty, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then
            Return
        End If

        AlternarCaras(documento)

        main.EditorDocIdentidad.CargarDocumento(documento)
        main.VisorDNI.CargarDocumento(documento, main.ZonaAreaAnverso, main.ZonaAreaReverso)
    End Sub

    ''' <summary>
    ''' Each image keeps its rotation and face type as it changes side.
    ''' </summary>
    Friend Shared Sub AlternarCaras(ByVal documento As IntnDocumentoIdentidad)
        Dim ruta = documento.RutaImagenAnverso
        documento.RutaImagenAnverso = documento.RutaImagenReverso
        documento.RutaImagenReverso = ruta

        Dim rotacion = documento.RotacionCaraA
        documento.RotacionCaraA = documento.RotacionCaraB
        documento.RotacionCaraB = rotacion

        Dim tipoCara = documento.TipoDeDocumentoAnverso
        documento.TipoDeDocumentoAnverso = documento.TipoDeDocumentoReverso
        documento.TipoDeDocumentoReverso = tipoCara

        documento.CarasAlternadas = Not documento.CarasAlternadas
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
