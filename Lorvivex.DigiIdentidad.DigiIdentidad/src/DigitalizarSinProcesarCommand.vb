Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.Localization

''' <summary>
''' Scans without recognising: the scanner's images go to the unprocessed-images folder, from where
''' the folder processing takes them later. The scan runs on Main's backgroundWorkerEscanerSinProc
''' (digitalizarCarpetaSinProcesar).
''' </summary>
Public Class DigitalizarSinProcesarCommand
    Implements ICommand

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        If IsNothing(parameter) Then
            Return True
        End If

        Dim main As Main = parameter

        If main.DigiIdentidad.Procesar.DocumentosProcesados.Count > 0 OrElse
                        main.bEstoyProcesandoDesdeEscaner OrElse
                        main.bEstoyProcesandoDesdeArchivo OrElse
                        main.bEstoyProcesandoDesdeCarpeta Then
            Return False
        End If
        Return True
    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        If IsNothing(parameter) Then
            Return
        End If
        Dim main As Main = parameter

        ' One document when the box is empty; text that is no number stops here.
        Dim numDocDigitalizar As Integer = 1
        If main.TxtNumDocDigitalizar.Text.Trim <> String.Empty AndAlso Not Integer.TryParse(main.TxtNumDocDigitalizar.Text.Trim, numDocDigitalizar) Then
            MsgBox(LocalizeResources.GetString(ResourceKeys.DigitalizarSinProcesarCommand_Execute_msgBoxElValor) & " " & main.TxtNumDocDigitalizar.Text & " " & LocalizeResources.GetString(ResourceKeys.DigitalizarSinProcesarCommand_Execute_msgBoxNoEs))
            Return
        End If

        ' An unavailable folder has already been reported there.
        Dim carpetaSinProcesar As String = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(True)
        If String.IsNullOrEmpty(carpetaSinProcesar) Then
            Return
        End If

        With main.DigiIdentidad.Procesar
            .ProcesarRutaCarpetaOriginales = carpetaSinProcesar
            .EscanerNumeroDocumentosAProcesar = numDocDigitalizar
            .EscanerOrigenPapel = OpcionesDigitalizacion.Default.OrigenPapel
            .EscanerObtenerSoloUnaCara = OpcionesDigitalizacion.Default.DigitalizacionUnaCara
            .EscanerObtenerVariosDocumentos = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentos
            .EscanerObtenerVariosDocumentosCalidad = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentosCalidad
            .EscanerMostrarVentanaProgreso = OpcionesDigitalizacion.Default.MostrarVentanaProgresoEscaner
            .EscanerMostrarVentanaConfiguracion = OpcionesDigitalizacion.Default.MostrarVentanConfiguracionEscaner
            .EscanerRetardoCamaPlana = OpcionesDigitalizacion.Default.RetardoCamaPlana
            .ProcesarTipoDocEspecifico = main.LeerTipoDocEspecifico
        End With

        main.digitalizarCarpetaSinProcesar()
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
