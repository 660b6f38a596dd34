' Resolves the folder paths the application reads and writes: the application folder, the user's
' pictures folder, the unprocessed, processed and dubious image folders, data and CSV export. Most
' lookups read a configured path first. When none is set, they build a default under the pictures
' folder (or documents), create it and save it to settings so later calls take the stored value.
' Whether integration is activated, as reported by EstadoEscanIdentidad, decides where the image
' folders are read from. Unavailable folders are reported in a message box and signalled by an
' empty result. Returned paths end in a backslash, except the dubious folder.
Imports Lorvivex.DigiIdentidad.Localization
Imports Lorvivex.DigiIdentidad.Core
Imports System.IO
Imports System.Windows
Imports System.Windows.MessageBox

Public Module ModOpcionesCarpetas
    ''' <summary>
    ''' Adds a trailing backslash so callers can append file names by concatenation.
    ''' </summary>
    Public Function RutaCarpetaAplicacion() As String
        Dim CarpetaApp As String = My.Application.Info.DirectoryPath
        If Not (CarpetaApp.EndsWith("\")) Then CarpetaApp = CarpetaApp + "\"
        Return CarpetaApp
    End Function

    ''' <summary>
    ''' The result always ends in a backslash, which the defaults below rely on when appending
    ''' "DigiIdentidad".
    ''' </summary>
    Public Function RutaCarpetasImagenes() As String
        Dim CarpetaImagenes As String = FileIO.SpecialDirectories.MyPictures
        'Si no es válida utilizar ruta de Mis Documentos
        If String.IsNullOrEmpty(CarpetaImagenes) Then
            CarpetaImagenes = FileIO.SpecialDirectories.MyDocuments
        End If
        If Not (CarpetaImagenes.EndsWith("\")) Then
            CarpetaImagenes = CarpetaImagenes + "\"
        End If
        Return CarpetaImagenes
    End Function

    ''' <summary>
    ''' Returns the unprocessed-images folder with a trailing backslash, or "" when a configured
    ''' folder no longer exists. Passing BNomostrarMensaje = True (the default) is what makes the
    ''' warning appear.
    ''' </summary>
    Public Function RutaCarpetasImagenesSinProcesar(Optional BNomostrarMensaje As Boolean = True) As String

        'INTEGRACION CON 5.0 Y NTNDIGIGEN
        'En Configuración buscar la carpeta correspondiente a la ruta de imágenes sin procesar
        Dim CCarpetaSinProcesar As String = ""

        ' When integration is activated the path comes from basConf, otherwise from the custom
        ' configuration key. In both cases an empty result falls through to the settings value
        ' below.
        Dim estado As EstadoEscanIdentidad = New EstadoEscanIdentidad()

        'Activar las carpetas de digigen
        If (estado.EstaActivado) Then
            CCarpetaSinProcesar = basConf.RutaImagenesSinProcesarLorvivexConfig()
        Else
            CCarpetaSinProcesar = Core.Configuracion.Configuracion.LeerClavePersonalizada("Integracion_DigiIdentidad", "RutaCarpetaSinProcesarIntegracionDigiIdentidad")
        End If

        If (String.IsNullOrEmpty(CCarpetaSinProcesar)) Then
            'Si no existe, buscamos la ruta las carpetas en OpcionesCarpetas.Default.PathImagenesSinProcesar
            CCarpetaSinProcesar = OpcionesCarpetas.Default.PathImagenesSinProcesar

            If (String.IsNullOrEmpty(CCarpetaSinProcesar)) Then
                'Si no existe, la carpeta por defecto será Mis Imagenes\DigiIdentidad\SinProcesar\

                CCarpetaSinProcesar = RutaCarpetasImagenes() + "DigiIdentidad"
                If (Not (FileIO.FileSystem.DirectoryExists(CCarpetaSinProcesar))) Then
                    FileIO.FileSystem.CreateDirectory(CCarpetaSinProcesar)
                End If

                If Not (CCarpetaSinProcesar.EndsWith("\")) Then
                    CCarpetaSinProcesar = CCarpetaSinProcesar + "\"
                End If
                CCarpetaSinProcesar = CCarpetaSinProcesar + "SinProcesar"
                If (Not (FileIO.FileSystem.DirectoryExists(CCarpetaSinProcesar))) Then
                    FileIO.FileSystem.CreateDirectory(CCarpetaSinProcesar)
                End If

                'Guardarlo en la configuracion para no tener q mirar aqui cada vez
                OpcionesCarpetas.Default.PathImagenesSinProcesar = CCarpetaSinProcesar
                OpcionesCarpetas.Default.Save()
                'y lo guardamos en el xml de configuracion
                Core.Configuracion.Configuracion.CambiarClavePersonalizada("Integracion_DigiIdentidad", "RutaCarpetaSinProcesarIntegracionDigiIdentidad", CCarpetaSinProcesar)
                Core.Configuracion.Configuracion.GuardarCambiosDeConfiguracion()
            Else

                'Si existe , comprobamos que siga operativa y si no lo está
                If (Not (FileIO.FileSystem.DirectoryExists(CCarpetaSinProcesar))) Then
                    ' A stored path that has vanished is not recreated. The caller gets "" and
                    ' must handle it.
                    If (BNomostrarMensaje) Then
                        MessageBox.Show(LocalizeResources.GetString(ResourceKeys.ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxNoSeTiene) & vbCr &
                                        vbCr & CCarpetaSinProcesar & vbCr &
                                        vbCr & LocalizeResources.GetString(ResourceKeys.ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxSolucione), LocalizeResources.GetString(ResourceKeys.ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxCarpetaNoAccesible), MessageBoxButton.OK, MessageBoxImage.Information)
                    End If
                    Return ""
                Else
                    'si lo esta lo guardamos en el xml de configuracion  por si actualizamos la aplicacion no perder las rutas 
                    Core.Configuracion.Configuracion.CambiarClavePersonalizada("Integracion_DigiIdentidad", "RutaCarpetaSinProcesarIntegracionDigiIdentidad", CCarpetaSinProcesar)
                    Core.Configuracion.Configuracion.GuardarCambiosDeConfiguracion()
                End If
            End If
        Else
            'Existe, comprobamos que siga operativa
            If (Not (FileIO.FileSystem.DirectoryExists(CCarpetaSinProcesar))) Then
                ' Here the configured path is only checked. It is never recreated or written back
                ' to settings.
                If (BNomostrarMensaje) Then
                    MessageBox.Show(LocalizeResources.GetString(ResourceKeys.ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxNoSeTiene) & vbCr &
                                    vbCr & CCarpetaSinProcesar & vbCr &
                                    vbCr & LocalizeResources.GetString(ResourceKeys.ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxSolucione), LocalizeResources.GetString(ResourceKeys.ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxCarpetaNoAccesible), MessageBoxButton.OK, MessageBoxImage.Information)
                End If
                Return ""
            End If
        End If

        ' Paths read from configuration may lack the separator, so one is appended before
        ' returning.
        If Not (CCarpetaSinProcesar.EndsWith("\")) Then
            CCarpetaSinProcesar = CCarpetaSinProcesar + "\"
        End If
        Return CCarpetaSinProcesar

    End Function

    ''' <summary>
    ''' Unlike the unprocessed variant, this has no option to suppress the warning and never reads
    ''' the custom configuration key. Any exception is reported and yields String.Empty.
    ''' </summary>
    Public Function RutaCarpetasImagenesProcesadas() As String

        Dim CCarpetaProcesada As String = String.Empty

        ' Any exception shows a message and the caller gets String.Empty.
        Try

            Dim estado As EstadoEscanIdentidad = New EstadoEscanIdentidad()

            'Activar las carpetas de digigen
            If (estado.EstaActivado) Then
                CCarpetaProcesada = basConf.RutaImagenesProcesadasLorvivexConfig()
            Else
                CCarpetaProcesada = OpcionesCarpetas.Default.PathImagenesProcesadas
            End If

            If (String.IsNullOrEmpty(CCarpetaProcesada)) Then

                CCarpetaProcesada = RutaCarpetasImagenes() + "DigiIdentidad"
                If (Not (FileIO.FileSystem.DirectoryExists(CCarpetaProcesada))) Then
                    FileIO.FileSystem.CreateDirectory(CCarpetaProcesada)
                End If

                If Not (CCarpetaProcesada.EndsWith("\")) Then
                    CCarpetaProcesada = CCarpetaProcesada + "\"
                End If
                CCarpetaProcesada = CCarpetaProcesada + "Procesadas"
                If (Not (FileIO.FileSystem.DirectoryExists(CCarpetaProcesada))) Then
                    FileIO.FileSystem.CreateDirectory(CCarpetaProcesada)
                End If

                'Registro en Default	
                OpcionesCarpetas.Default.PathImagenesProcesadas = CCarpetaProcesada
                OpcionesCarpetas.Default.Save()

                ' A fresh EstadoEscanIdentidad is queried again. When activated, the new default
                ' is also written into the basConf folder tree so both sources hold the same path.
                If (New EstadoEscanIdentidad().EstaActivado()) Then
                    basConf.ConfEN.Carpetas.DocUni.Identidad = CCarpetaProcesada
                End If

            End If

            If Not (CCarpetaProcesada.EndsWith("\")) Then
                CCarpetaProcesada = CCarpetaProcesada + "\"
            End If

            ' Runs for configured and default paths alike. A missing folder is reported and
            ' signalled by String.Empty instead of being created.
            If Not (Directory.Exists(CCarpetaProcesada)) Then
                MessageBox.Show("El directorio destino de las imágenes porcesadasno existe o no está disponible: " + CCarpetaProcesada, "Carpeta no encontrada", MessageBoxButton.OK, MessageBoxImage.Information)
                Return String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message + ": " + CCarpetaProcesada, "Carpeta no encontrada", MessageBoxButton.OK, MessageBoxImage.Information)
            Return String.Empty
        End Try

        Return CCarpetaProcesada

    End Function

    ''' <summary>
    ''' Reads only the settings value. An empty value is replaced by Pictures\DigiIdentidad\Datos,
    ''' which is created and saved. A stored path is returned without an existence check, and I/O
    ''' exceptions are not caught here.
    ''' </summary>
    Public Function RutaCarpetasDatos() As String
        Dim CarpetaAutomatico As String = OpcionesCarpetas.Default.PathCarpetaXML
        If String.IsNullOrEmpty(CarpetaAutomatico) Then
            CarpetaAutomatico = RutaCarpetasImagenes() + "DigiIdentidad"
            If (Not (FileIO.FileSystem.DirectoryExists(CarpetaAutomatico))) Then
                FileIO.FileSystem.CreateDirectory(CarpetaAutomatico)
            End If
            If Not (CarpetaAutomatico.EndsWith("\")) Then
                CarpetaAutomatico = CarpetaAutomatico + "\"
            End If
            CarpetaAutomatico = CarpetaAutomatico + "Datos"
            If (Not (FileIO.FileSystem.DirectoryExists(CarpetaAutomatico))) Then
                FileIO.FileSystem.CreateDirectory(CarpetaAutomatico)
            End If

            OpcionesCarpetas.Default.PathCarpetaXML = CarpetaAutomatico
            OpcionesCarpetas.Default.Save()
        End If

        If Not (CarpetaAutomatico.EndsWith("\")) Then
            CarpetaAutomatico = CarpetaAutomatico + "\"
        End If
        Return CarpetaAutomatico
    End Function

    ''' <summary>
    ''' Follows the same steps as RutaCarpetasDatos, using the ExportadosCSV subfolder and the
    ''' PathCarpetaCSV setting.
    ''' </summary>
    Public Function RutaCarpetasExportadosCSV() As String
        Dim CarpetaAutomatico As String = OpcionesCarpetas.Default.PathCarpetaCSV
        If String.IsNullOrEmpty(CarpetaAutomatico) Then
            CarpetaAutomatico = RutaCarpetasImagenes() + "DigiIdentidad"
            If (Not (FileIO.FileSystem.DirectoryExists(CarpetaAutomatico))) Then
                FileIO.FileSystem.CreateDirectory(CarpetaAutomatico)
            End If
            If Not (CarpetaAutomatico.EndsWith("\")) Then
                CarpetaAutomatico = CarpetaAutomatico + "\"
            End If
            CarpetaAutomatico = CarpetaAutomatico + "ExportadosCSV"
            If (Not (FileIO.FileSystem.DirectoryExists(CarpetaAutomatico))) Then
                FileIO.FileSystem.CreateDirectory(CarpetaAutomatico)
            End If

            OpcionesCarpetas.Default.PathCarpetaCSV = CarpetaAutomatico
            OpcionesCarpetas.Default.Save()
        End If

        If Not (CarpetaAutomatico.EndsWith("\")) Then
            CarpetaAutomatico = CarpetaAutomatico + "\"
        End If
        Return CarpetaAutomatico

    End Function


    ''' <summary>
    ''' Returns Nothing when the unprocessed folder is unavailable and String.Empty when its Dudosos
    ''' subfolder is missing, so callers need String.IsNullOrEmpty. The subfolder is never created.
    ''' The result has no trailing backslash because Path.Combine adds none.
    ''' </summary>
    Public Function RutaCarpetaDudosos() As String

        Dim CCarpetaDudosos As String
        ' Passing True means the unavailable-folder warning is already shown inside the call, so
        ' no second message follows.
        Dim RutaSinProcesar As String = RutaCarpetasImagenesSinProcesar(True)
        If String.IsNullOrEmpty(RutaSinProcesar) Then
            ' En este caso, el mensaje se ha mostrado dentro de RutaCarpetasImagenesSinProcesar()
            Return Nothing
        End If

        CCarpetaDudosos = Path.Combine(RutaSinProcesar, "Dudosos")

        If Directory.Exists(CCarpetaDudosos) Then
            Return CCarpetaDudosos
        Else
            Return String.Empty
        End If
    End Function

End Module
