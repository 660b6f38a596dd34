Imports System.Windows
Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.Localization

Public Class SaveAsCommand
    Implements ICommand

    ''' <summary>
    ''' Same rule as SaveCommand: disabled while processed documents are pending, and enabled only
    ''' for an opened document.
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

            guardarDocumentoComo(ventanaPrincipal)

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

    ''' <summary>
    ''' Exports the viewer's images to the chosen name. There is no warning for an existing file,
    ''' and a name that does not exist yet is accepted. Errors go to a message box.
    ''' </summary>
    Friend Sub guardarDocumentoComo(ventanaPrincipal As Main)
        Try
            Dim dlg As New System.Windows.Forms.SaveFileDialog()
            Dim _Resultado As New Core.Resultado

            dlg.Title = LocalizeResources.GetString(ResourceKeys.SaveAsCommand_guardarDocumentoComo_SaveFileDialog1Title)
            dlg.InitialDirectory = ModOpcionesCarpetas.RutaCarpetasImagenesProcesadas()
            dlg.CheckPathExists = True
            dlg.CheckFileExists = False
            dlg.OverwritePrompt = False
            dlg.Filter = FiltroTipoArchivos()

            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ventanaPrincipal.VisorDNI.ExportarImagenes(dlg.FileName)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Labels and patterns alternate, so TIF is filter index 1, which the dialog preselects by
    ''' default. Reordering changes which format is preselected.
    ''' </summary>
    Friend Function FiltroTipoArchivos() As String
        Return "TIF|*.tif|JPG|*.jpg|PDF|*.pdf|BMP|*.bmp|" & _
                "PNG|*.png|GIF|*.gif|J2k|*.j2k|JBIG2|*.jbig2|JP2|*.jp2|WMF|*.wmf"
    End Function

End Class
