Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.Hoteles
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.DigiIdentidad.Localization

Public Class ProcesarCarpetaCommand
    Implements ICommand

    ''' <summary>
    ''' Shared by every instance and reloaded on each Execute, so option changes apply to the next
    ''' run.
    ''' </summary>
    Private Shared _CurrentConfig As AcuseReciboConfigVM
    Private Shared Property CurrentConfig As AcuseReciboConfigVM
        Get
            Return _CurrentConfig
        End Get
        Set(value As AcuseReciboConfigVM)
            _CurrentConfig = value
        End Set
    End Property

    ''' <summary>
    ''' One controller for all instances, created once when the class is first used.
    ''' </summary>
    Private Shared _AcuseReciboController As ConfiguracionDigiIdentidadAcuseRecibo = New ConfiguracionDigiIdentidadAcuseRecibo()
    Private Shared Property AcuseReciboController As ConfiguracionDigiIdentidadAcuseRecibo
        Get
            Return _AcuseReciboController
        End Get
        Set(value As ConfiguracionDigiIdentidadAcuseRecibo)
            _AcuseReciboController = value
        End Set
    End Property

    ''' <summary>
    ''' La propiedad AnularConfirmacion  se pone a True cuando se procesa desde el caja(se confirma que quieres la opcion de procesar desde caja , Sí o No) y
    ''' se pone a False desde aquí una vez que se pone procesar desde caja. y se hace con la finalidad de que no me pida la
    ''' confimación que tenemos de que quiere procesar desde carpeta
    ''' </summary>
    ''' <remarks></remarks>
    Private _AnularConfirmacion As Boolean = False
    ''' <summary>
    ''' When True, the confirmation is skipped. It is reset only after a run finishes without an
    ''' exception, so it stays set if processing throws.
    ''' </summary>
    Public Property AnularConfirmacion() As Boolean
        Get
            Return _AnularConfirmacion
        End Get
        Set(ByVal value As Boolean)
            _AnularConfirmacion = value
        End Set
    End Property

    ''' <summary>
    ''' Disabled while any processing path is active or processed documents are pending, so a second
    ''' run cannot start over the first.
    ''' </summary>
    Public Function CanExecute(parameter As [Object]) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        ' Controles para poder anular el evento,  parece ser que el event en si deshabilita los control que hay en pantalla
        ' una vez se clica en ellos, me tengo que asegurar de no clicar en un boton varias veces
        ' soltar esos eventos del boton.
        If IsNothing(parameter) Then Return True

        Dim ventanaPrincipal = DirectCast(parameter, Main)

        ' no puedo estar procesando en vario hilos, una vez que estoy procesando internamente 
        ' desde el esc o desde la carpeta no puedo permitir esta opcion.
        If ventanaPrincipal.DigiIdentidad.Procesar.DocumentosProcesados.Count > 0 _
             OrElse ventanaPrincipal.bEstoyProcesandoDesdeEscaner = True _
             OrElse ventanaPrincipal.bEstoyProcesandoDesdeArchivo = True _
             OrElse ventanaPrincipal.bEstoyProcesandoDesdeCarpeta = True Then Return False

        Return True
    End Function

    Public Sub Execute(parameter As [Object]) Implements System.Windows.Input.ICommand.Execute
        If Not IsNothing(parameter) Then
            Dim ventanaPrincipal = DirectCast(parameter, Main)
            'se inicializa esta variable para que no salga el mensaje de que ya ha ledo un document electronico
            Main.EstoyProcesandoManual = False
            ventanaPrincipal.btnDarDeAltaSinImagen.IsEnabled = False
            '05NOV20 para que no salga el mensaje de que ya ha leido un document


            'Controlamos que la ruta origen de la que queremos obtener las imagenes no sea null o vacia
            Dim CarpetaOrigenProcesamiento As String
            ' An empty source folder stops here, before any UI state or flag has been changed.
            CarpetaOrigenProcesamiento = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(True)
            If String.IsNullOrEmpty(CarpetaOrigenProcesamiento) Then
                ' Aviso
                MessageBox.Show("La ruta elegida no es la correcta, por favor seleccione un origen de datos correcto.")
                ventanaPrincipal.btnDarDeAltaSinImagen.IsEnabled = True
                Return
            End If

            ' This config decides below which processing path runs.
            CurrentConfig = AcuseReciboController.Load()

            Try
                'UI para inciar el proceso de ID
                'Muestra el cartel (Comprobando imagen DNI - Comprobando firma) y 
                'Hace aparecer el GRID de la foto y firma.
                ventanaPrincipal.bEstoyProcesandoDesdeCarpeta = True
                ventanaPrincipal.EditorDocIdentidad.MostrarBotones(False)
                ventanaPrincipal.Cursor = Cursors.Wait
                ventanaPrincipal.BtnMostrarOpciones.IsEnabled = False

                'Borramos todos los archivos de foto y firma procesados anteriormente
                BorrarArchivosFotoYFirma(CarpetaOrigenProcesamiento & ventanaPrincipal.sCarpetaFotoFirmas)


                'SI YA SE HABIAN PROCESADO DNIS POR UNO DE LOS CAMINOS EN ROJO YA SE LE AVISA AL
                'USUARIO QUE DOCUMENTO YA SE HA PROCESADO CUANDO SE PROCESE POR OTRO CAMINO DISTINTO¿??

                'PIDE CONFIRMACION SOLO SI NO ESTA HABILITADA LA OPCION AcuseReciboActivado: PARA ACUSES
                'EN EL CASO DE LOS ACUSES SE PUEDE PROCESAR EN AMARILLO (NO ESTA PIDIENDO CONFIRMACION)
                If AnularConfirmacion = False AndAlso MessageBox.Show(LocalizeResources.GetString(ResourceKeys.ProcesarCarpetaCommand_Execute_MsgBoxDesea), LocalizeResources.GetString(ResourceKeys.ProcesarCarpetaCommand_Execute_MsgBoxDeseaContinuar), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then
                    'proceso cancelado...
                    ventanaPrincipal.TextoBarraEstado.Text = LocalizeResources.GetString(ResourceKeys.ProcesarCarpetaCommand_Execute_TextoBarraEstadoText)
                    ' Cancelling undoes the setup and re-enables the buttons, but the JPG files
                    ' deleted above are already gone.
                    ventanaPrincipal.Cursor = Cursors.Arrow
                    ventanaPrincipal.EditorDocIdentidad.MostrarBotones(True)
                    ventanaPrincipal.BtnMostrarOpciones.IsEnabled = True
                    ventanaPrincipal.btnObtenerDesdeCarpeta.IsEnabled = True
                    ventanaPrincipal.bEstoyProcesandoDesdeCarpeta = False
                    'se inicializa esta variable para que no salga el mensaje de que ya ha ledo un document electronico
                    Main.EstoyProcesandoManual = False
                    '05NOV20 para que no salga el mensaje de que ya ha leido un document
                    ventanaPrincipal.btnDarDeAltaSinImagen.IsEnabled = True

                    ' This return skips the reset after the Try block, so every flag and button
                    ' must be restored here.
                    Return
                End If

                ventanaPrincipal.bMensajeCompletado = True
                ventanaPrincipal.bEstoyProcesandoDesdeCarpeta = True

                ' With acknowledgements enabled, the acknowledgement-only path runs. Otherwise the
                ' folder is processed with an empty argument.
                If CurrentConfig.AcuseReciboActivado = True Then
                    'La empresa tiene la opcion de acuse activada
                    ventanaPrincipal.ProcesarCarpetaAcuseReciboSolo()
                Else
                    'No se tiene activada la opcion de acuses.
                    ventanaPrincipal.ProcesarCarpetaSolo("")
                End If

                AnularConfirmacion = False
                'UI para parar el proceso de ID
                'Oculta el cartel (Comprobando imagen DNI - Comprobando firma) y 
                'Hace desaparecer el GRID de la foto y firma.
                ventanaPrincipal.EditorDocIdentidad.MostrarBotones(True)
                ventanaPrincipal.BtnMostrarOpciones.IsEnabled = True
                ventanaPrincipal.Cursor = Cursors.Arrow
            Catch ex As Exception
                ' On an error the UI is restored here and the flags are cleared after the block.
                ' AnularConfirmacion keeps its value.
                MsgBox(ex.Message)
                'UI para incidencia en el proceso de ID
                ventanaPrincipal.Cursor = Cursors.Arrow
                ventanaPrincipal.EditorDocIdentidad.MostrarBotones(True)
                ventanaPrincipal.BtnMostrarOpciones.IsEnabled = True
            End Try

            ' Runs after both success and error, but not after a cancelled confirmation.
            ventanaPrincipal.bEstoyProcesandoDesdeCarpeta = False
            ventanaPrincipal.BtnMostrarOpciones.IsEnabled = True
            'se inicializa esta variable para que no salga el mensaje de que ya ha ledo un document electronico
            Main.EstoyProcesandoManual = False
            '05NOV20 para que no salga el mensaje de que ya ha leido un document
            ventanaPrincipal.btnDarDeAltaSinImagen.IsEnabled = True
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
    ''' Deletes only *.JPG files in the folder itself, not in subfolders. The caller builds the path
    ''' by plain concatenation, so a separator must already be at the join. Any failure is ignored
    ''' and stops the loop, leaving the remaining files.
    ''' </summary>
    Public Sub BorrarArchivosFotoYFirma(path As String)
        'Si GrdBordeFotoFirmas está visible quiere decir que antes se proceso un DNI 
        'pulcramos los residuos del GridFirmas que es el que contiene las imágenes de la foto y la firma
        Try
            Dim directory As New DirectoryInfo(path)
            Dim files As FileInfo() = directory.GetFiles("*.JPG")
            Dim searchfile As FileInfo

            For Each searchfile In files
                searchfile.Delete()
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
