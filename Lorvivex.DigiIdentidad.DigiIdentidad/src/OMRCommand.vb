Imports System.Windows
Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.OMR.Acuses

''' <summary>
''' Reads again the marked boxes of the acknowledgement of receipt open in the editor, with the
''' form model chosen in the ribbon's selector. The office, notifier, dates and counter the
''' document already carries stay with it.
''' </summary>
Public Class OMRCommand
    Implements ICommand

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        If IsNothing(parameter) Then
            Return True
        End If
        Dim main As Main = parameter

        Dim documento = main.EditorDocIdentidad.ObtenerDocumento()
        Return documento IsNot Nothing AndAlso Not String.IsNullOrEmpty(documento.RutaImagenAnverso) AndAlso
            main.AcuseReciboSeleccionado IsNot Nothing AndAlso
            Not (main.bEstoyProcesandoDesdeEscaner OrElse main.bEstoyProcesandoDesdeArchivo OrElse main.bEstoyProcesandoDesdeCarpeta)
    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        If IsNothing(parameter) Then
            Return
        End If
        Dim main As Main = parameter

        Try
            Dim documento As ntnDocumentoIdentidad = main.EditorDocIdentidad.ObtenerDocumento()
            Dim anterior As AcuseRecibo = documento.ResultadoAcuseRecibo
            With main.DigiIdentidad.Procesar
                .DocumentoProcesado = documento
                .ProcesarTipoDocEspecifico = ntnTipoDocumento.AcuseRecibo
                .LeerAcuseDeRecibo = True
                .AcuseDeReciboID = main.AcuseReciboSeleccionado.Id
                .EscanerObtenerSoloUnaCara = True
            End With

            ' The reading puts a fresh model on the document.
            Dim resultado As IResultado = main.DigiIdentidad.Procesar.ReLeerDatos_DocumentoProcesado()
            If resultado.Codigo <> EResultado.Correcto Then
                MessageBox.Show(resultado.Texto)
            End If
            If anterior IsNot Nothing AndAlso documento.ResultadoAcuseRecibo IsNot Nothing Then
                documento.ResultadoAcuseRecibo.Sede = anterior.Sede
                documento.ResultadoAcuseRecibo.Notificador = anterior.Notificador
                documento.ResultadoAcuseRecibo.FechaResultado = anterior.FechaResultado
                documento.ResultadoAcuseRecibo.FechaEscaneo = anterior.FechaEscaneo
                documento.ResultadoAcuseRecibo.Contador = anterior.Contador
            End If

            main.EditorDocIdentidad.CargarDocumento(documento)
            main.VisorDNI.CargarDocumento(documento, main.ZonaAreaAnverso, main.ZonaAreaReverso)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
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
