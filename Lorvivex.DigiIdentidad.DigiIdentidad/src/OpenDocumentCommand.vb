Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.Localization

Public Class OpenDocumentCommand
    Implements ICommand

    ''' <summary>
    ''' A null parameter enables the command, and Execute then does nothing. Any other parameter
    ''' must be the Main window, or the cast throws outside any handler.
    ''' </summary>
    Public Function CanExecute(parameter As [Object]) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        ' No permitimos clicar ( es decir, mostramos la opcion de Buscar por la DB)
        ' si no se carga en la DB o equivalente.

        If IsNothing(parameter) Then Return True

        Dim ventanaPrincipal = DirectCast(parameter, Main)

        ' Si ya he cargado un grupo de archivos en la lista de historial no permito clicar en
        ' el boton Abrir, aunque tenga un documento xml cargado.
        If ventanaPrincipal.DigiIdentidad.Procesar.DocumentosProcesados.Count > 0 Then
            ' hay imagenes para guardar...
            Return False
        End If


        Return True
    End Function

    ''' <summary>
    ''' With both search boxes empty, the user picks an XML file. Otherwise the record is opened by
    ''' document number. Errors go to a message box, including a parameter that is not Main.
    ''' </summary>
    Public Sub Execute(parameter As [Object]) Implements System.Windows.Input.ICommand.Execute
        If Not IsNothing(parameter) Then
            Try
                Dim ventanaPrincipal = DirectCast(parameter, Main)

                Dim XmlRepository As Repositorio.Repositorio = FactoriaRepositorio.InstanciarRepositorioSegunOpciones()

                ' Activa el dialogo para determinar que quiere abrir.

                If String.IsNullOrEmpty(ventanaPrincipal.TxtBuscar.Text) AndAlso String.IsNullOrEmpty(ventanaPrincipal.TxtBuscarQuickAccestoolBar.Text) Then

                    Dim dlg As New System.Windows.Forms.OpenFileDialog()
                    dlg.Filter = "Datos XML (*.*)|*.xml"

                    dlg.Title = LocalizeResources.GetString(ResourceKeys.OpenDocumentCommand_Execute_dlgTitle)
                    dlg.InitialDirectory = XmlRepository.GetDatosDirPath()

                    If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        ventanaPrincipal.AbrirDesdeXML(dlg.FileName)
                    End If
                Else
                    ' Debemos buscar tanto en el acceso rapido como en el texto en el cuadro de buscar del cuberto ribbon.
                    Dim numero = ventanaPrincipal.TxtBuscar.Text

                    ' Compatibilidad con aplicacion anterior
                    If String.IsNullOrEmpty(numero) Then
                        ' The ribbon box wins when both boxes hold text. The toolbar box is read
                        ' only when the ribbon box is empty.
                        numero = ventanaPrincipal.TxtBuscarQuickAccestoolBar.Text
                    End If

                    ' Surrounding spaces are trimmed before the number is turned into a path.
                    Dim rutaXML As String = XmlRepository.GetXmlFilePath(numero.Trim())

                    ventanaPrincipal.AbrirDesdeXML(rutaXML)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Forwarding to RequerySuggested lets WPF re-evaluate CanExecute whenever it re-queries
    ''' commands. Raising the event forces that re-query for every command.
    ''' </summary>
    Public Custom Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
        AddHandler(value As EventHandler)
            AddHandler CommandManager.RequerySuggested, value
        End AddHandler
        RemoveHandler(value As EventHandler)
            RemoveHandler CommandManager.RequerySuggested, value
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
            CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event
End Class
