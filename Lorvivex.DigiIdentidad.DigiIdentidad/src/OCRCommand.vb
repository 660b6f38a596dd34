Imports System.Windows
Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.Core

''' <summary>
''' Reads again the document open in the editor, as the type chosen there (the button reads
''' "Leer cheque" or "Leer código" for those types) and within the areas drawn on the viewer. Main
''' also runs it when the user changes the document's type.
''' </summary>
Public Class OCRCommand
    Implements ICommand

    ''' <summary>
    ''' Enabled while the editor holds a document with its front image and no run is under way.
    ''' </summary>
    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        If IsNothing(parameter) Then
            Return True
        End If
        Dim main As Main = parameter

        Dim documento = main.EditorDocIdentidad.ObtenerDocumento()
        Return documento IsNot Nothing AndAlso Not String.IsNullOrEmpty(documento.RutaImagenAnverso) AndAlso
            Not (main.bEstoyProcesandoDesdeEscaner OrElse main.bEstoyProcesandoDesdeArchivo OrElse main.bEstoyProcesandoDesdeCarpeta)
    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        If IsNothing(parameter) Then
            Return
        End If
        Dim main As Main = parameter

        Try
            ' The editor's own instance is read again, so the list of processed documents keeps it.
            Dim documento As ntnDocumentoIdentidad = main.EditorDocIdentidad.ObtenerDocumento()
            With main.DigiIdentidad.Procesar
                .DocumentoProcesado = documento
                .ProcesarTipoDocEspecifico = documento.TipoDeDocumento
                .LeerAcuseDeRecibo = False
                .ObtenerFoto = OpcionesFormatoSalida.Default.ObtenerFoto
                .ObtenerFirma = OpcionesFormatoSalida.Default.ObtenerFirma
                .EscanerObtenerSoloUnaCara = OpcionesDigitalizacion.Default.DigitalizacionUnaCara
            End With
            Dim asignarPropiedades As New AsignarPropiedadesProcesar()
            asignarPropiedades.AsignarPropiedades_ZonaImagenAnverso(main)
            asignarPropiedades.AsignarPropiedades_ZonaImagenReverso(main)

            Dim resultado As IResultado = main.DigiIdentidad.Procesar.ReLeerDatos_DocumentoProcesado()
            If resultado.Codigo <> EResultado.Correcto Then
                MessageBox.Show(resultado.Texto)
            End If

            main.EditorDocIdentidad.CargarDocumento(documento)
            main.VisorDNI.CargarDocumento(documento, main.ZonaAreaAnverso, main.ZonaAreaReverso)
            main.EstablecerLabelBotonOCR(documento.TipoDeDocumento)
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
