Imports System.Windows
Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization

''' <summary>
''' Recognises one document from the image file the user picks as its front; its back is the file
''' DeducirNombreReverso pairs with it, unless documents are read by one side only. The engine
''' reads it on the calling thread and the result opens in the editor and the viewer for review, as
''' the other processing paths leave theirs.
''' </summary>
Public Class ProcesarArchivoCommand
    Implements ICommand

    ''' <summary>
    ''' Disabled while documents are pending or any scanner, file or folder run is under way.
    ''' </summary>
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

        Dim dlg As New System.Windows.Forms.OpenFileDialog()
        dlg.Title = LocalizeResources.GetString(ResourceKeys.ProcesarArchivoCommand_Execute_dlgTitle)
        dlg.Filter = "Imágenes (*.jpg;*.jpeg;*.tif;*.tiff;*.bmp;*.png;*.pdf)|*.jpg;*.jpeg;*.tif;*.tiff;*.bmp;*.png;*.pdf|Todos los archivos (*.*)|*.*"
        dlg.InitialDirectory = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(False)
        If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Return
        End If

        main.bEstoyProcesandoDesdeArchivo = True
        Main.EstoyProcesandoManual = False
        main.btnDarDeAltaSinImagen.IsEnabled = False

        Try
            If main.DocumentoAbierto = 1 Then
                main.CerrarDocumento()
            End If

            ' A fresh instance drops the previous documents; every setting below applies to it.
            main.DigiIdentidad = New ntnIdentidad()
            With main.DigiIdentidad.Procesar
                .DocumentoProcesado = New ntnDocumentoIdentidad With {
                    .RutaImagenAnverso = dlg.FileName,
                    .RutaImagenReverso = If(OpcionesDigitalizacion.Default.DigitalizacionUnaCara, String.Empty, DeducirNombreReverso(dlg.FileName))
                }
                .ObtenerFoto = OpcionesFormatoSalida.Default.ObtenerFoto
                .ObtenerFirma = OpcionesFormatoSalida.Default.ObtenerFirma
                .EscanerObtenerSoloUnaCara = OpcionesDigitalizacion.Default.DigitalizacionUnaCara
                .EscanerObtenerVariosDocumentos = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentos
                .EscanerObtenerVariosDocumentosCalidad = OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentosCalidad
                .ProcesarTipoDocEspecifico = main.LeerTipoDocEspecifico
            End With
            Dim asignarPropiedades As New AsignarPropiedadesProcesar()
            asignarPropiedades.AsignarPropiedades_ZonaImagenAnverso(main)
            asignarPropiedades.AsignarPropiedades_ZonaImagenReverso(main)

            main.TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.ProcesarArchivoCommand_Execute_TextoBarraEstadoText)
            main.Cursor = Cursors.Wait

            Dim resultado As IResultado = main.DigiIdentidad.Procesar.ProcesarArchivo()

            ' The engine adds the document it read to DocumentosProcesados, also when its image
            ' failed; with none there, its message is all there is.
            If main.DigiIdentidad.Procesar.DocumentosProcesados.Count = 0 Then
                MessageBox.Show(resultado.Texto)
                main.ResetDocumento()
            Else
                Dim documento As ntnDocumentoIdentidad = main.DigiIdentidad.Procesar.DocumentosProcesados(0)
                main.ContadorIdentidad = 0
                main.EditorDocIdentidad.CargarDocumento(documento)
                main.VisorDNI.CargarDocumento(documento, main.ZonaAreaAnverso, main.ZonaAreaReverso)
                If String.IsNullOrEmpty(documento.RutaImagenReverso) OrElse OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloAnverso Then
                    main.VisorDNI.MostrarSoloVisor1()
                ElseIf OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloReverso Then
                    main.VisorDNI.MostrarSoloVisor2()
                Else
                    main.VisorDNI.MostrarAmbosVisores()
                End If
                main.TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.ProcesarArchivoCommand_Execute_TextoBarraEstadoText1) & " " &
                    main.DigiIdentidad.Procesar.DocumentosProcesados.Count.ToString & " " &
                    LocalizeResources.GetString(ResourceKeys.ProcesarArchivoCommand_Execute_TextoBarraEstadoText2)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        main.Cursor = Cursors.Arrow
        main.bEstoyProcesandoDesdeArchivo = False
        main.btnDarDeAltaSinImagen.IsEnabled = True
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
