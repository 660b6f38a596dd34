' Steps Main back one entry in DigiIdentidad.Procesar.DocumentosProcesados, using
' Main.ContadorIdentidad as the zero-based cursor that DocumentoSiguienteCommand moves forward.
' Execute lowers the cursor, loads that entry into both the editor and the DNI viewer, rewrites
' the status bar and may collapse the viewer to one panel. Any exception is shown in a message
' box.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization
Imports System.Windows
Imports System.Windows.Input

Public Class DocumentoAnteriorCommand
    Implements ICommand


    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        If IsNothing(parameter) Then
            Return True
        End If

        Dim main As Main = parameter

        ' Enabled only with at least two processed documents, a cursor of 1 or more and no folder
        ' run in progress; for example, 3 documents with the cursor at 0 leave it disabled.
        If main.DigiIdentidad.Procesar.DocumentosProcesados.Count > 1 AndAlso main.ContadorIdentidad >= 1 AndAlso Not main.bEstoyProcesandoDesdeCarpeta Then
            Return True
        End If
        Return False

    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        If IsNothing(parameter) Then
            Return
        End If

        Try

            Dim main As Main = parameter
            CargarAnterior(main)

        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub CargarAnterior(main As Main)

        ' The cursor drops before it is checked; from 0 it would become -1 and nothing would load,
        ' which is why CanExecute asks for at least 1.
        main.ContadorIdentidad -= 1

        If main.ContadorIdentidad >= 0 Then
            main.EditorDocIdentidad.CargarDocumento(
                                       (main.DigiIdentidad.Procesar.DocumentosProcesados(main.ContadorIdentidad)))
            main.VisorDNI.CargarDocumento(main.DigiIdentidad.Procesar.DocumentosProcesados(main.ContadorIdentidad), Nothing, Nothing)
            ' Shows a one-based position: cursor 1 with 3 documents reads "2 <text> 3 <text>".
            main.TextoBarraEstado.Text = (main.ContadorIdentidad + 1).ToString() & " " & LocalizeResources.GetString(ResourceKeys.DocumentoAnteriorCommand_CargarAnterior_TextoBarraEstado) & " " & main.DigiIdentidad.Procesar.DocumentosProcesados.Count.ToString & " " & LocalizeResources.GetString(ResourceKeys.DocumentoAnteriorCommand_CargarAnterior_TextoDocumentosProcesados)
        End If

        If main.ContadorIdentidad >= 0 Then
            ' The viewer is reduced to its first panel only for single-sided scanning or an
            ' electronic DNI reading, and only when neither photo nor signature is requested.
            If OpcionesDigitalizacion.Default.DigitalizacionUnaCara OrElse main.DigiIdentidad.Procesar.DocumentosProcesados(main.ContadorIdentidad).TipoDeDocumento = ntnTipoDocumento.LECTURA_DNI_ELECTRONICO Then

                If Not OpcionesFormatoSalida.Default.ObtenerFoto AndAlso Not OpcionesFormatoSalida.Default.ObtenerFirma Then
                    main.VisorDNI.MostrarSoloVisor1()
                End If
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
