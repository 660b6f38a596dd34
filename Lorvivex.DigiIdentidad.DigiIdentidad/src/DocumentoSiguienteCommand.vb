' Steps Main forward one entry in DigiIdentidad.Procesar.DocumentosProcesados, sharing
' Main.ContadorIdentidad as the zero-based cursor with DocumentoAnteriorCommand. Execute raises
' the cursor, loads the entry into the editor and the DNI viewer and rewrites the status bar. If
' the cursor passes the end, it is pulled back and the last entry is reloaded. Exceptions are
' caught and shown in a message box.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization
Imports System.Windows
Imports System.Windows.Input

Public Class DocumentoSiguienteCommand
    Implements ICommand


    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        If IsNothing(parameter) Then
            Return True
        End If
        Dim main As Main = parameter

        ' And evaluates both sides, which has no effect here because neither side changes
        ' anything; 3 documents with the cursor at 1 enable the command, and at 2 they disable it.
        If main.DigiIdentidad.Procesar.DocumentosProcesados.Count > 1 And main.ContadorIdentidad < main.DigiIdentidad.Procesar.DocumentosProcesados.Count - 1 Then
            Return True
        End If

        Return False

    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute


        Try
            If IsNothing(parameter) Then
                Return
            End If

            Dim main As Main = parameter
            CargarSiguiente(main)

        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub CargarSiguiente(main As Main)

        ' The cursor is raised before the bounds check, so the Else branch below must undo a step
        ' past the last index.
        main.ContadorIdentidad += 1

        If main.ContadorIdentidad < main.DigiIdentidad.Procesar.DocumentosProcesados.Count Then

            main.EditorDocIdentidad.CargarDocumento(main.DigiIdentidad.Procesar.DocumentosProcesados(main.ContadorIdentidad))
            main.VisorDNI.CargarDocumento(main.DigiIdentidad.Procesar.DocumentosProcesados(main.ContadorIdentidad), Nothing, Nothing)
            ' One-based position in the status bar: cursor 0 of 4 documents shows "1 <text> 4
            ' <text>".
            main.TextoBarraEstado.Text = (main.ContadorIdentidad + 1).ToString & " " & LocalizeResources.GetString(ResourceKeys.DocumentoSiguienteCommand_CargarAnterior_TextoDe) & " " & main.DigiIdentidad.Procesar.DocumentosProcesados.Count.ToString & " " & LocalizeResources.GetString(ResourceKeys.DocumentoSiguienteCommand_CargarAnterior_TextoDocumentosProcesados)

        Else
            ' Clamps back to the last index: with 3 documents a cursor of 2 becomes 3, fails the
            ' check and returns to 2, and that entry is reloaded. With an empty list the cursor
            ' falls to 0 and the lookup throws, which Execute reports in its message box.
            main.ContadorIdentidad = main.ContadorIdentidad - 1
            main.EditorDocIdentidad.CargarDocumento(main.DigiIdentidad.Procesar.DocumentosProcesados(main.ContadorIdentidad))
            main.VisorDNI.CargarDocumento(main.DigiIdentidad.Procesar.DocumentosProcesados(main.ContadorIdentidad), Nothing, Nothing)
            main.TextoBarraEstado.Text = (main.ContadorIdentidad + 1).ToString & " " & LocalizeResources.GetString(ResourceKeys.DocumentoSiguienteCommand_CargarAnterior_TextoDe) & " " & main.DigiIdentidad.Procesar.DocumentosProcesados.Count.ToString & " " & LocalizeResources.GetString(ResourceKeys.DocumentoSiguienteCommand_CargarAnterior_TextoDocumentosProcesados)
        End If

        ' Runs on every call, because after either branch the cursor indexes an entry that was
        ' just loaded; it applies the same single-panel rule as the backward command.
        If OpcionesDigitalizacion.Default.DigitalizacionUnaCara OrElse main.DigiIdentidad.Procesar.DocumentosProcesados(main.ContadorIdentidad).TipoDeDocumento = ntnTipoDocumento.LECTURA_DNI_ELECTRONICO Then

            If Not OpcionesFormatoSalida.Default.ObtenerFoto AndAlso Not OpcionesFormatoSalida.Default.ObtenerFirma Then
                main.VisorDNI.MostrarSoloVisor1()
            End If
        End If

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
