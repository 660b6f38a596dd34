Imports System.Windows
Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.Localization


Public Class SaveCommand
    Implements ICommand

    ''' <summary>
    ''' Disabled while processed documents are waiting to be saved. Enabled only when a document was
    ''' opened (DocumentoAbierto = 1).
    ''' </summary>
    Public Function CanExecute(parameter As [Object]) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        ' Comprobamos que hay un documento cargado en pantalla.
        If IsNothing(parameter) Then Return True

        Dim ventanaPrincipal = DirectCast(parameter, Main)

        ' Si ya he cargado un grupo de archivos en la lista de historial no permito clicar en
        ' el boton Abrir, aunque tenga un documento xml cargado.
        If ventanaPrincipal.DigiIdentidad.Procesar.DocumentosProcesados.Count > 0 Then
            ' hay imagenes para guardar...
            Return False
        End If

        'Solo me puedo salvar si viene de un documento abierto y no estamos procesando nada.
        If ventanaPrincipal.DocumentoAbierto = 1 Then Return True

        Return False
    End Function

    Public Sub Execute(parameter As [Object]) Implements System.Windows.Input.ICommand.Execute
        ' Guardar el xml actual.
        If Not IsNothing(parameter) Then
            Dim ventanaPrincipal = DirectCast(parameter, Main)

            Try
                ' The XML path is derived from the document number, so the number must be set
                ' before saving.
                Dim numeroDocumento As String = ventanaPrincipal.EditorDocIdentidad.ObtenerDocumento().NumeroDocumento

                Dim XmlRepository As Repositorio.Repositorio = FactoriaRepositorio.InstanciarRepositorioSegunOpciones()
                Dim xmlFileName As String
                xmlFileName = XmlRepository.GetXmlFilePath(numeroDocumento)

                Dim identidad = ventanaPrincipal.EditorDocIdentidad.ObtenerDocumento()

                ' The XML is written before the index. If serialization throws, the index is not
                ' generated.
                identidad.SerializaraXML(xmlFileName)

                ' Rename is the default. Only the option value "Sobrescribir" switches to
                ' overwrite, so any other value, including empty, keeps Rename.
                Dim duplicados As Repositorio.Repositorio.ComportamientoExisteImagen = Repositorio.Repositorio.ComportamientoExisteImagen.Renombrar
                If OpcionesGeneral.Default.Duplicados = "Sobrescribir" Then duplicados = Repositorio.Repositorio.ComportamientoExisteImagen.Sobrescribir

                XmlRepository.GenerarIni(identidad, duplicados)

                ' The confirmation shows the full path that was written.
                MsgBox(LocalizeResources.GetString(ResourceKeys.SaveCommand_Execute_MsgBoxDocumento) & vbCrLf & xmlFileName, vbOKOnly + vbInformation, LocalizeResources.GetString(ResourceKeys.SaveCommand_Execute_MsgBoxGuardar))

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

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
