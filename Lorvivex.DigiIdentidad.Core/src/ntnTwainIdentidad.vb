Imports System.IO
Imports System.Runtime.ExceptionServices
Imports GdPicture9
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.DigiIdentidad.Core.Configuracion
Imports Lorvivex.DigiIdentidad.Core.Configuracion.Configuracion

Friend Class ntnTwainIdentidad

#Region "PROPIEDADES"

    ''' <summary>
    ''' EstablecerProgreso reports through this worker, and only when it was set up with
    ''' WorkerReportsProgress.
    ''' </summary>
    Public WithEvents m_BackGroundWorker As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Indica si el documento se ha cogido del alimentador automático o de la cámara plana
    ''' </summary>
    ''' <remarks></remarks>
    Property ePaperSuply As eEscanerOrigenPapel = eEscanerOrigenPapel.Automatico

    ''' <summary>
    ''' Indica el número de segundos de retardo que en escáneres de cama plana se puede establecer para el escaneo de documentos
    ''' que tengan lámpara y alguna capa que no se transparente (p.ej. un carnet de conduir doblado, un pasaporte, o un libro)
    ''' para que el documento pueda salir totalmente transparente
    ''' </summary>
    ''' <remarks></remarks>
    Property RetardoCamaPlana As Integer = 0

    ''' <summary>
    ''' Indica si el recorte se va a realizar por tamaño o por SingleFeed
    ''' </summary>
    ''' <remarks></remarks>
    Property RecortePorTamaño As Boolean = False

    ''' <summary>
    ''' Modo de color del Escaneado
    ''' ColorImagen =< 0 -> En blanco y Negro
    ''' ColorImagen = 1 -> Niveles de Grises
    ''' ColorImagen = 2 -> Color
    ''' </summary>
    ''' <remarks></remarks>
    Property ColorImagen As EnumColorImagen = EnumColorImagen.Color

    ''' <summary>
    ''' Si está a Vbtrue, la imagen resultado se recortará a la forma de la página de A4
    ''' </summary>
    ''' <remarks></remarks>
    Private Property RecortarTamaño As Boolean = False

    ''' <summary>
    ''' Si está a Vbtrue, la imagen resultado se Enderezará, esto solo ocurre para los escáneres ScanSnap
    ''' </summary>
    ''' <remarks></remarks>
    Private Property Enderezar As Boolean = False


    ''' <summary>
    ''' Almacena el nombre del escáner a utilizar
    ''' </summary>
    ''' <remarks></remarks>
    Private Property NombreEscaner As String = ""

    ''' <summary>
    ''' El manejador de la ventana. Para Windows es el identificador de la pantalla enviado por la aplicación al motor, se usa para que se realice
    ''' en esta ventana su gestión al motor, ej. Si ponemos un formulario en pantalla a 100x600 (Ancho: 100 y Alto: 600) tenemos que informar de su ID.
    ''' </summary>
    ''' <remarks></remarks>
    Private Property hwnd As IntPtr = IntPtr.Zero


    ''' <summary>
    ''' Indica que se está digitalizando la imagen desde el Alimentador de Documentos
    ''' </summary>
    ''' <remarks></remarks>
    Private DesdeCamaPlana As Boolean = False


#End Region


#Region "METODOS DE ACCESO PUBLICOS"

    ''' <summary>
    ''' ntnTwainIdentidad : Constructor de la clase
    ''' </summary>
    ''' <param name="Handler"></param>
    ''' <remarks></remarks>
    Friend Sub New(Optional ByVal Handler As IntPtr = Nothing)
        ' An omitted handle arrives as IntPtr.Zero. The handle is passed as the parent window
        ' to every TWAIN call in this class.
        hwnd = IIf(IsNothing(Handler) = True, System.IntPtr.Zero, Handler)
    End Sub

    ''' <summary>
    ''' SeleccionarEscanerTwain: El motor, enumera los escaneres conectados y le pasan a ntnTwainIdentidad el que se ha de seleccionar
    ''' Al seleccionarloa ntnTwainIdentidad, se comprueba si el escáner es nuevo (o lo tiene ya enumerado), y se cambia el que anterior
    ''' que tenía por uno nuevo
    ''' </summary>
    ''' <param name="NombreScaner"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function SeleccionarEscanerTwainNombre(ByVal NombreScaner As String) As IResultado
        Dim oRes As Resultado
        Dim MyResultado As New Resultado With {.Codigo = EResultado.General}

        ' Rejected by name before any driver or setting is touched, so the stored scanner
        ' stays unchanged.
        If NombreScaner.ToUpper.Contains("TYPE2018") Then
            MyResultado.Codigo = EResultado.General
            MyResultado.Texto = "El escáner RICOH Aficio 2018 no está soportado por DigiIdentidad"
            Return MyResultado
        End If

        Try
            '' selecciona el escaner Twain suministrado por el Fabricante,
            '' devuelve True si NO existe el Scanner, o si el usuario NO selecciono un escaner (ha cancelado), y Falso en caso contrario
            NombreEscaner = NombreScaner
            '' Establecemos la ruta del escáner que hemos seleccionado
            EstablecerRutaDSM()
            ' The name is assigned before EstablecerRutaDSM because the DSM path depends on
            ' it. It is stored in settings before OpenScanner because OpenScanner reads the
            ' name back from settings.
            LiberarRecursosEscaner()
            '' Primero el EscanerNombre se cambia en el archivo de configuración
            SetEscanerNombre(NombreEscaner)
            GuardarCambiosDeConfiguracion()
            oRes = OpenScanner()
            '' Abre el escaner Twain
            If oRes.Codigo <> EResultado.Correcto Then
                MyResultado.Codigo = EResultado.General
                MyResultado.Texto = oRes.Texto
                Return MyResultado
            End If

            '' después se comprueba si el fuente de datos twain del escáner es compatible con el motor
            If oGdPictureImaging.TwainHasFlatBed() AndAlso NombreEscaner.ToUpper.IndexOf("BROTHER ADS") < 0 Then
                ' Lamp flag 1 means the source has a flatbed; it later enables the flatbed
                ' delay and the flatbed origin in SetEscanerOrigenGetPasadas. The model name
                ' excluded in the condition is stored as 0 even when it reports a flatbed.
                SetEscanerLampara(1)
            Else
                SetEscanerLampara(0)
            End If

            ' The second save stores the lamp flag, which is only known once the source is
            ' open.
            GuardarCambiosDeConfiguracion()

            '' por ultimo se cierra el driver del fabricante Twain
            LiberarRecursosEscaner()
            MyResultado.Codigo = EResultado.Correcto
        Catch ex As Exception
            MyResultado.Codigo = EResultado.General
            MyResultado.Texto = ex.Message.ToString
        End Try

        Return MyResultado
    End Function

    ''' <summary>
    ''' SeleccionarEscanerTwain: El motor, enumera los escaneres conectados y le pasan a ntnTwainIdentidad el que se ha de seleccionar
    ''' Al seleccionarlo a ntnTwainIdentidad, se comprueba si el escáner es nuevo (o lo tiene ya enumerado), y se cambia el que anterior
    ''' que tenía por uno nuevo
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function SeleccionarEscanerTwain() As Resultado

        Dim MyResultado As New Resultado With {.Codigo = EResultado.General}

        Try
            '' selecciona el escaner Twain suministrado por el Fabricante,
            '' devuelve True si NO existe el Scanner, o si el usuario NO selecciono un escaner (ha cancelado), y Falso en caso contrario
            '' Establecemos la ruta del escáner que hemos seleccionado
            EstablecerRutaDSM()
            LiberarRecursosEscaner()
            ' Shows the source selection dialog. When it returns False, the TWAIN state is
            ' mapped to a result, so a cancel at state 3 comes back as RC_CANCEL.
            If Not oGdPictureImaging.TwainSelectSource(hwnd) Then
                Dim status As Integer = CInt(oGdPictureImaging.TwainGetState())
                MyResultado = EstablecerResSegunEstatusGDPicture(status)
                LiberarRecursosEscaner()
                Return MyResultado
            End If
            If Not oGdPictureImaging.TwainOpenDefaultSource(hwnd) Then
                MyResultado.Codigo = EResultado.RC_FAILURE
                MyResultado.Texto = oGdPictureImaging.TwainGetLastResultCode.ToString
                LiberarRecursosEscaner()
                Return MyResultado
            End If
            ' The stored name is whatever source the dialog left as default.
            NombreEscaner = oGdPictureImaging.TwainGetDefaultSourceName(hwnd)
            SetEscanerNombre(NombreEscaner)
            If oGdPictureImaging.TwainHasFlatBed() AndAlso NombreEscaner.ToUpper.IndexOf("BROTHER ADS") < 0 Then
                SetEscanerLampara(1)
            Else
                SetEscanerLampara(0)
            End If
            GuardarCambiosDeConfiguracion()
            '' por ultimo se cierra el driver del fabricante Twain
            LiberarRecursosEscaner()
            MyResultado.Codigo = EResultado.Correcto
        Catch ex As Exception
            MyResultado.Codigo = EResultado.General
            MyResultado.Texto = ex.Message.ToString
        End Try

        Return MyResultado
    End Function

    ''' <summary>
    ''' EscanearTwain: Se realiza el escaneo de documentos pasos:
    ''' OPEN => Lo abre con la lámpara
    ''' se comprueba propiedades del fabricante
    ''' LIBERAR RECURSOS
    ''' </summary>
    ''' <param name="strRutaTifOut"></param>
    ''' <param name="ProcesarDocumentos"></param>
    ''' <param name="ImageID"></param>
    ''' <param name="numeroDocumentos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function EscanearTwain(ByRef strRutaTifOut As String, ByVal ProcesarDocumentos As Boolean, ByRef ImageID() As Integer,
                                  Optional ByVal numeroDocumentos As Integer = 1, Optional ByVal MostrarConfigEscaner As Boolean = False,
                                  Optional ByVal CrearArchivoEsperaReversoEnCamaPlanaManual As Boolean = False,
                                  Optional ByVal MostrarFormularioConImagenEsperaReversoEnCamaPlanaManual As Boolean = False) As Resultado

        Dim MyResultado As New Resultado()
        MyResultado.Codigo = EResultado.General
        '' Variable de retorno
        Dim oResultado = MyResultado

        Dim oFiltros As New ntnFiltrosImagen

        ' strRutaTifOut is ByRef, so the caller gets back the generated base name, which
        ' prefixes every page file. An empty result means the temp folder is not configured.
        strRutaTifOut = GetNombreArchivoEliminarTemp(strRutaTifOut)

        If strRutaTifOut = "" Then
            oResultado.Codigo = EResultado.ErrorRutas
            oResultado.Texto = "Error en la configuración de la carpeta Temporal. Revise Config.xml"
            Return oResultado
        End If

        ' Reset on every call; SetEscanerOrigenGetPasadas may set it again for the matched
        ' model.
        glBorrarCaratulaPasaportesDuplex = False

        '' Si esta establecido, guardamos la imagen original con el suffix "_DEBUG" en el mismo directorio, para saber exactamente lo que estamos escaneando
        Dim strRutaTifOutDEBUG As String = GetNombreRutaTemp_DEBUG()

        ' A single index runs across all documents and passes, and ImageID is one flat array
        ' grown with ReDim Preserve. For example, two documents scanned in two passes of one
        ' page each give indices 0 and 1 for the first and 2 and 3 for the second.
        Dim lngIndice As Integer = 0
        Dim ImageIDExpandido() As Integer = Nothing

        '' El total de documentos que tiene que escanear
        For glIndiceDocumentosEscaneados As Integer = 1 To numeroDocumentos

            ' Number of passes per document, as returned by SetEscanerOrigenGetPasadas. 1
            ' means a single pass, simplex or duplex, covers the document; 2 means front and
            ' back are acquired in separate passes.
            Dim lngModoEscaneado_Temp As Integer = 1
            Dim lngIndiceInicioDocumento As Integer = lngIndice
            oFiltros = New ntnFiltrosImagen()
            Try
                ' Progress codes: 2 to 4 mark opening and configuring, lngIndice + 5 follows
                ' each acquired page, 99 and 100 + n cover the splitting stage, and 1000 + i
                ' counts each second of flatbed delay.
                EstablecerProgreso(2)
                LiberarRecursosEscaner()
                oResultado = OpenScanner()
                If oResultado.Codigo <> EResultado.Correcto Then
                    LiberarRecursosEscaner()
                    Return oResultado
                End If
                EstablecerProgreso(3)
                lngModoEscaneado_Temp = SetEscanerOrigenGetPasadas(ePaperSuply)
                ' SetEscanerFormato sets the resolution first, and SetEscanerTamañoPapel may
                ' then lower it to 200 dpi in several-documents mode. Swapping these calls
                ' would undo that.
                SetEscanerFormato()
                SetEscanerTamañoPapel()
                SetEscanerInterfaz()


                ' Both branches show or hide the driver UI the same way. Only later documents
                ' on a manual flatbed add a prompt before scanning.
                If glIndiceDocumentosEscaneados = 1 Then
                    oGdPictureImaging.TwainSetHideUI(Not MostrarConfigEscaner)
                Else
                    '' Si es el segundo documento que digitaliza, mostramos la boton de aceptar para que pueda escanear el documento
                    oGdPictureImaging.TwainSetHideUI(Not MostrarConfigEscaner)
                    If ePaperSuply = eEscanerOrigenPapel.CamaPlana_Manual AndAlso Not MostrarConfigEscaner Then
                        MsgBox("Pulse Aceptar para digitalizar el documento " & glIndiceDocumentosEscaneados.ToString, vbOKOnly, "Pulse Aceptar")
                    End If
                End If

                ' Both flags are written by SetEscanerTamañoPapel, so these assignments must
                ' stay after the configuration calls above.
                oFiltros.bEnderezar = Enderezar
                oFiltros.bRecortarTamaño = RecortarTamaño

                Dim EscanearPorLaCara As Boolean = False
                EstablecerProgreso(4)
                Dim EsIdentificadorDeCaraEnDobleCara As Boolean = False
                For NumPasadasDobleCara As Integer = 1 To lngModoEscaneado_Temp
                    EsIdentificadorDeCaraEnDobleCara = False
                    ' Before the second pass on a manual flatbed, the user must turn the
                    ' document over. There are three ways to wait: a form with an image, a
                    ' message box, or a marker file.
                    If ePaperSuply = eEscanerOrigenPapel.CamaPlana_Manual AndAlso NumPasadasDobleCara > 1 AndAlso Not MostrarConfigEscaner Then
                        If Not CrearArchivoEsperaReversoEnCamaPlanaManual Then
                            If MostrarFormularioConImagenEsperaReversoEnCamaPlanaManual Then
                                Dim mFE As New FormEsperaReversoEscanerCamaPlanaManual
                                mFE.lbMensaje.Text = GetTextoMensajeFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual()
                                mFE.BtnAceptar.Text = GetTextoBotonFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual()
                                mFE.PBImage.Image = System.Drawing.Image.FromFile(GetRutaImagenFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual())
                                mFE.BtnAceptar.Focus()
                                MODMessageBox.FormPrimerPlano(mFE)
                                mFE.PBImage.Image.Dispose()
                                mFE.Dispose()

                            Else
                                MODMessageBox.MessageboxPrimerPlano("Pulse Aceptar para digitalizar el reverso del documento", "Pulse Aceptar", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            End If
                        Else
                            ' The wait ends only when some other party deletes the marker
                            ' file. It is polled once a second with no time limit.
                            File.Create(RutaArchivoEsperaReversoEscanerCamaPlanaManual()).Close()
                            Threading.Thread.Sleep(1000)
                            Do While File.Exists(RutaArchivoEsperaReversoEscanerCamaPlanaManual())
                                Threading.Thread.Sleep(1000)
                            Loop
                        End If
                    End If

                    '' Si el escáner es cámara plana y tiene lámpara, sólo esperamos el retardo si NO estamos comprobando el tamaño del papel
                    If NumPasadasDobleCara <> 1 OrElse glIndiceDocumentosEscaneados <> 1 Then
                        '' Se aplica el retardo de la cámara PLana, solo si MostrarConfigEscaner=FALSE, es decir se va a escanear
                        If Not MostrarConfigEscaner Then
                            ' The flatbed delay is skipped on the first pass of the first
                            ' document. It applies only with lamp flag 1 and origin CamaPlana
                            ' or Automatico. Each second reports 1000 + i, so RetardoCamaPlana
                            ' = 3 sends 1001, 1002 and 1003 over three seconds.
                            If GetEscanerLampara() = 1 Then
                                If ePaperSuply = eEscanerOrigenPapel.CamaPlana OrElse ePaperSuply = eEscanerOrigenPapel.Automatico Then
                                    For i As Integer = 1 To RetardoCamaPlana
                                        Threading.Thread.Sleep(1000)
                                        EstablecerProgreso(1000 + i)
                                    Next
                                End If
                            End If
                        End If
                    End If
                    '' Iniciamos el escaneo con la capacidadd de DOBLE ALIMENTACION activada
                    Do
                        '' Metemos la imagen en un array
                        ReDim Preserve ImageID(lngIndice)
                        '' Cargamos la imagen del escaner en el componente
                        ImageID(lngIndice) = oGdPictureImaging.TwainAcquireToGdPictureImage(hwnd)
                        If ImageID(lngIndice) <> 0 Then
                            EsIdentificadorDeCaraEnDobleCara = False
                            '' Si es el Primer documento, el Ancho/Alto es el de Portada y Contraportada (2 hojas), reducimos a la mitad el tamaño de la imagen, porque es continua.
                            If glIndiceDocumentosEscaneados = 1 Then
                                If (NombreEscaner.ToUpper.Contains("FI-65") OrElse NombreEscaner.ToUpper.Contains("FI-60") OrElse NombreEscaner.ToUpper.Contains("FI-60")) Then
                                    ' Applies on the first document only, and only for the
                                    ' models named in these conditions. An image whose size
                                    ' matches the lamp area is tested for an empty face, with
                                    ' a threshold that differs by model. A blank result aborts
                                    ' the scan as no document on the glass.
                                    If EsTamannoLamparaFujitsuFi6x(AnchoenCentimetros(ImageID(lngIndice)), AltoenCentimetros(ImageID(lngIndice))) Then
                                        Dim oDetectarCarasBlancas As New ntnDetectarCarasBlancoNegras
                                        oDetectarCarasBlancas._ImageId = ImageID(lngIndice)
                                        '' Las Fujitsu del Colegio (FI60) al recortar el folio, deja una saliente en la imagen que hay que recortar
                                        If NombreEscaner.ToUpper.Contains("FI-60") Then
                                            EsIdentificadorDeCaraEnDobleCara = oDetectarCarasBlancas.Detectar_CaraVacia(95, False, False)
                                        Else
                                            EsIdentificadorDeCaraEnDobleCara = oDetectarCarasBlancas.Detectar_CaraVacia(97, False, False)
                                        End If
                                    End If
                                ElseIf glIndiceDocumentosEscaneados = 1 AndAlso NombreEscaner.ToUpper.Contains("AVA5") AndAlso EsTamannoLamparaAvisionA5(AnchoenCentimetros(ImageID(lngIndice)), AltoenCentimetros(ImageID(lngIndice))) Then
                                    Dim oDetectarCarasBlancas As New ntnDetectarCarasBlancoNegras
                                    oDetectarCarasBlancas._ImageId = ImageID(lngIndice)
                                    EsIdentificadorDeCaraEnDobleCara = oDetectarCarasBlancas.Detectar_CaraVacia(97, False, False)

                                End If
                            End If

                            ' The blank-face and failed-acquisition paths set Codigo and Texto
                            ' and then raise error 2. The Catch below recognises number 2 and
                            ' keeps that Texto.
                            If EsIdentificadorDeCaraEnDobleCara Then
                                oGdPictureImaging.ReleaseGdPictureImage(ImageID(lngIndice))
                                LiberarRecursosEscaner()
                                oGdPictureImaging.TwainCloseSourceManager(hwnd)
                                oResultado.Codigo = EResultado.RC_FAILURE
                                oResultado.Texto = "No ha introducido ningun documento en la lámpara del escáner."
                                Err.Raise(2)
                                GoTo FinEscaneado
                            Else
                                If NumPasadasDobleCara = 1 Then
                                    EscanearPorLaCara = False
                                Else
                                    ' On the second pass, the face follows the parity of the
                                    ' global index: odd means back. For example, with one
                                    ' document, pass 1 stores index 0 (front), pass 2 stores
                                    ' index 1, which is odd, so MejorarImagen receives True.
                                    EscanearPorLaCara = ((lngIndice Mod 2) = 1)
                                End If
                                '' Sólo para el caso de que este establecido, guardamos la imagen original con el suffix "_DEBUG" en el mismo directorio, para saber exactamente lo que esta escaneando
                                If Not String.IsNullOrEmpty(strRutaTifOutDEBUG) Then
                                    ' Written before MejorarImagen, so the debug copy holds
                                    ' the page as the scanner delivered it. Str puts a leading
                                    ' space before positive numbers, hence the Trim.
                                    oGdPictureImaging.SaveAsJPEG(ImageID(lngIndice), strRutaTifOutDEBUG & "_" & RellenaCerosIzda(Trim(Str(lngIndice)), 3) & ".jpg", 75)
                                End If


                                ' Single-document mode enhances each face here.
                                ' Several-documents mode only brings images to 300 dpi,
                                ' because splitting happens after all documents are scanned.
                                If Not glObtenerVariosDocumentos Then
                                    oFiltros.MejorarImagen(ImageID(lngIndice), EscanearPorLaCara)
                                    ' With ProcesarDocumentos False, each page is written to
                                    ' disk as JPEG quality 75 and its ID is released at
                                    ' FinEscaneado. With True, the IDs are returned in ImageID
                                    ' and the caller must release them.
                                    If Not ProcesarDocumentos Then
                                        oGdPictureImaging.SaveAsJPEG(ImageID(lngIndice), strRutaTifOut & "_" & RellenaCerosIzda(Trim(Str(lngIndice)), 3) & ".jpg", 75)
                                    End If
                                Else
                                    If Not ProcesarDocumentos Then
                                        oFiltros.Ajustar_300Dpi(ImageID(lngIndice))
                                        oGdPictureImaging.SaveAsJPEG(ImageID(lngIndice), strRutaTifOut & "_" & RellenaCerosIzda(Trim(Str(lngIndice)), 3) & ".jpg", 75)
                                    End If
                                End If
                                oResultado.Codigo = EResultado.Correcto
                                lngIndice = lngIndice + 1
                                ' Each acquired page takes the next slot. The loop repeats
                                ' while TwainGetState is above 5, that is, while the source
                                ' still has transfers pending, so one pass can yield several
                                ' pages from the feeder.
                                EstablecerProgreso(lngIndice + 5)
                            End If
                        Else
                            oGdPictureImaging.ReleaseGdPictureImage(ImageID(lngIndice))
                            LiberarRecursosEscaner()
                            oGdPictureImaging.TwainCloseSourceManager(hwnd)
                            oResultado.Codigo = EResultado.RC_FAILURE
                            oResultado.Texto = oGdPictureImaging.TwainGetLastResultCode().ToString
                            Err.Raise(2)
                            GoTo FinEscaneado
                        End If
                    Loop While oGdPictureImaging.TwainGetState() > 5
                    '' Comprobamos si el escanado es de una sola cara o Doble Cara
                    '' OJO el escaneo de Pasaportes siempre es horizontal y requiere que el escáner este en ModoEscaneado=2 para su correcta digitalización
                    If lngModoEscaneado_Temp > 1 And (NumPasadasDobleCara = 1) Then
                        ' After the first pass of a two-pass scan, passports stop here; any
                        ' other document closes and reopens the source to acquire the back.
                        ' ImageID(lngIndice - 1) is the last page acquired, which exists
                        ' because a failed acquisition leaves through the Catch.
                        If Not ((Not glObtenerVariosDocumentos AndAlso (DetectarTipoPorTamaño_IDImagen(ImageID(lngIndice - 1)) = ntnTipoDocumento.Pasaporte)) OrElse (glObtenerVariosDocumentos AndAlso glObtenerTipoDocEspecifico = ntnTipoDocumento.Pasaporte)) Then
                            ' After reopening, only format, paper size and interface are
                            ' applied again. The source and duplex choice made by
                            ' SetEscanerOrigenGetPasadas is not repeated.
                            oGdPictureImaging.TwainCloseSource()
                            oResultado = OpenScanner()
                            '' Abre el escaner Twain
                            If oResultado.Codigo <> EResultado.Correcto Then
                                LiberarRecursosEscaner()
                                Return oResultado
                            End If

                            SetEscanerFormato()
                            SetEscanerTamañoPapel()
                            SetEscanerInterfaz()
                            oGdPictureImaging.TwainSetHideUI(Not MostrarConfigEscaner)
                        Else
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next

FinEscaneado:
                If Not ProcesarDocumentos Then
                    LiberarImagenes(ImageID, lngIndiceInicioDocumento)
                End If
                '' Liberamos la imagen
            Catch ex As Exception
                '' No ha introducido ningun documento en la lámpara del escáner.
                If Not (Err.Number = 2 OrElse Err.Number = 0) Then
                    oResultado.Texto = ex.Message.ToString
                End If
                ' Any error releases every image acquired so far and not yet released (without
                ' ProcesarDocumentos, earlier documents were released at FinEscaneado), and closes
                ' the scanner before returning.
                LiberarImagenes(ImageID, If(ProcesarDocumentos, 0, lngIndiceInicioDocumento))
                LiberarRecursosEscaner()
                Return oResultado
            End Try
        Next

        Try
            LiberarRecursosEscaner()

            If glObtenerVariosDocumentos Then
                '' Dividimos las imágenes según sean de 11 (A4) o de pasaportes de 5,5 (A8)
                Dim oDivirImagen As New ntnDividirImagen
                Dim lngIndiceListaOrigen As Integer = 0
                '' Inserta de 1, una Nueva imagen donde estan separados los documentos de 5,5 2 de Pasaporte.  
                '' Esto lo tiene que hacer por cada pareja de imagenes que tenga son 2 documentos separados. 
                If ProcesarUnaSolaCara OrElse ImageID.Length = 1 Then
                    For lngIndice = 0 To ImageID.GetUpperBound(0)
                        oFiltros.Ajustar_300Dpi(ImageID(lngIndice))
                        oDivirImagen._ImageId_A = ImageID(lngIndice)
                        EstablecerProgreso(99)
                        EstablecerProgreso(100 + ImageID.GetUpperBound(0) + 1)
                        If oDivirImagen.ObtenerArrayImagenes_DividirArchivo.Codigo = EResultado.Correcto AndAlso Not IsNothing(oDivirImagen.ArrayImagenes) Then
                            ' Grows the output by the number of pieces. For example, with two
                            ' entries already stored and a split giving three pieces (upper
                            ' bound 2), the upper bound becomes 4 and the pieces land in slots
                            ' 2 to 4.
                            ReDim Preserve ImageIDExpandido(lngIndiceListaOrigen + oDivirImagen.ArrayImagenes.GetUpperBound(0))
                            For lngIndexArray As Integer = 0 To oDivirImagen.ArrayImagenes.GetUpperBound(0)
                                ImageIDExpandido(lngIndiceListaOrigen) = oDivirImagen.ArrayImagenes(lngIndexArray)
                                lngIndiceListaOrigen = lngIndiceListaOrigen + 1
                                EstablecerProgreso(100 + lngIndiceListaOrigen)
                            Next
                            '' liberamos la imagen DOBLE
                            oGdPictureImaging.ReleaseGdPictureImage(ImageID(lngIndice))
                        Else
                            '' En caso de que la imagen no se pueda separar, se mete en la última posición
                            ReDim Preserve ImageIDExpandido(lngIndiceListaOrigen)
                            ' An image that cannot be split is kept unchanged as the next
                            ' entry, so the output order follows the scan order.
                            ImageIDExpandido(lngIndiceListaOrigen) = ImageID(lngIndice)
                            lngIndiceListaOrigen = lngIndiceListaOrigen + 1
                        End If
                        oDivirImagen = New ntnDividirImagen
                        EstablecerProgreso(100 + lngIndiceListaOrigen)
                    Next
                Else
                    For lngIndice = 0 To ImageID.GetUpperBound(0) Step 2
                        oFiltros.Ajustar_300Dpi(ImageID(lngIndice))
                        oFiltros.Ajustar_300Dpi(ImageID(lngIndice + 1))
                        oDivirImagen._ImageId_A = ImageID(lngIndice)
                        oDivirImagen._ImageId_B = ImageID(lngIndice + 1)
                        EstablecerProgreso(99)
                        EstablecerProgreso(100 + ImageID.GetUpperBound(0) + 1)
                        If oDivirImagen.ObtenerArrayImagenes_DividirArchivo.Codigo = EResultado.Correcto AndAlso Not IsNothing(oDivirImagen.ArrayImagenes) Then
                            ReDim Preserve ImageIDExpandido(lngIndiceListaOrigen + oDivirImagen.ArrayImagenes.GetUpperBound(0))
                            For lngIndexArray As Integer = 0 To oDivirImagen.ArrayImagenes.GetUpperBound(0)
                                ImageIDExpandido(lngIndiceListaOrigen) = oDivirImagen.ArrayImagenes(lngIndexArray)
                                lngIndiceListaOrigen = lngIndiceListaOrigen + 1
                                EstablecerProgreso(100 + lngIndiceListaOrigen)
                            Next
                            '' liberamos la imagen DOBLE
                            oGdPictureImaging.ReleaseGdPictureImage(ImageID(lngIndice))
                            oGdPictureImaging.ReleaseGdPictureImage(ImageID(lngIndice + 1))
                        Else
                            '' En caso de que la imagen no se pueda separar, se mete en la última posición
                            ReDim Preserve ImageIDExpandido(lngIndiceListaOrigen + 1)
                            ImageIDExpandido(lngIndiceListaOrigen) = ImageID(lngIndice)
                            lngIndiceListaOrigen = lngIndiceListaOrigen + 1
                            ImageIDExpandido(lngIndiceListaOrigen) = ImageID(lngIndice + 1)
                            lngIndiceListaOrigen = lngIndiceListaOrigen + 1
                        End If
                        oDivirImagen = New ntnDividirImagen
                        EstablecerProgreso(100 + lngIndiceListaOrigen)
                    Next
                End If
                ' From here on, ImageID refers to the split list built above.
                ImageID = ImageIDExpandido
            ElseIf glIntercalarVariosDocumentos AndAlso Not ProcesarUnaSolaCara AndAlso ImageID.Length > 3 Then
                Dim otmpIntercalador As New ntnTwain_IntercaladorAnversosReversos
                ImageID = otmpIntercalador.IntercalarArrayImagenes(ImageID)
                otmpIntercalador = Nothing
            End If

        Catch ex As Exception
            oResultado.Codigo = EResultado.General
            oResultado.Texto = ex.Message.ToString
        End Try

        '' Establecer el Formato del Escaneo
        SetEscanerFormatoDigiGen()

        Return oResultado

    End Function

    ''' <summary>
    ''' Opens the source unless the caller says it is already open, and applies the same
    ''' settings as a scan so the dialog starts from them. The scanner is released at the end on
    ''' every path.
    ''' </summary>
    Friend Function AbrirConfiguracionEscaner(Optional ByVal EscanerAbierto As Boolean = False) As Resultado

        '' Variable de retorno
        Dim oResultado = New Resultado With {
            .Codigo = EResultado.Correcto
        }

        Try
            If Not EscanerAbierto Then
                oResultado = OpenScanner()
                If oResultado.Codigo <> EResultado.Correcto Then
                    LiberarRecursosEscaner()
                    Return oResultado
                End If
            End If

            If Not oGdPictureImaging.TwainIsSetupDialogSourceAvailable() Then
                oResultado.Codigo = EResultado.RC_FAILURE
                oResultado.Texto = "El modelo de escáner seleccionado, no permite abrir el formulario de Configuración. Solo es necesario para definir caracterísitcas especiales, calibrar ciertos modelos de escáner, etc."
                LiberarRecursosEscaner()
                Return oResultado
            End If

            SetEscanerOrigenGetPasadas(ePaperSuply)
            SetEscanerFormato()
            SetEscanerTamañoPapel()
            SetEscanerInterfaz()

            If Not oGdPictureImaging.TwainShowSetupDialogSource(hwnd) Then
                oResultado.Codigo = EResultado.RC_FAILURE
                oResultado.Texto = oGdPictureImaging.TwainGetLastResultCode().ToString
                LiberarRecursosEscaner()
                Return oResultado
            End If
        Catch ex As Exception
            oResultado.Codigo = EResultado.General
            oResultado.Texto = ex.Message.ToString
        End Try
        LiberarRecursosEscaner()
        Return oResultado
    End Function

#End Region

#Region "METODOS PRIVADOS"

    ''' <summary>
    ''' Lets the AccessViolationException that the native TwainOpenSource call can raise reach
    ''' the Catch below. Without this attribute, .NET 4 does not pass corrupted-state exceptions
    ''' to managed handlers, and the process ends instead.
    ''' </summary>
    <HandleProcessCorruptedStateExceptions>
    Private Function OpenScanner() As Resultado

        Dim bAbierto As Boolean
        Dim oResultado = New Resultado With {
            .Codigo = EResultado.General
        }

        Try
            ' The name is always reloaded from settings, so any value assigned to
            ' NombreEscaner earlier is replaced by the stored one.
            NombreEscaner = GetEscanerNombre()
            EstablecerRutaDSM()
            ' With no stored name, the default source is opened and its name and lamp flag are
            ' saved. This happens only below state 4; otherwise bAbierto stays False and the
            ' failure path runs. Unlike the selection methods, no model is excluded from the
            ' lamp flag here.
            If String.IsNullOrEmpty(NombreEscaner) Then
                '' Si el escáner esta cerrado o esta abierto, el estado es 3, de hay en adelante ya esta seleccionado y consultado el nombre
                If oGdPictureImaging.TwainGetState() < 4 Then
                    bAbierto = oGdPictureImaging.TwainOpenDefaultSource(hwnd)
                    If Not bAbierto Then
                        oResultado.Codigo = EResultado.RC_FAILURE
                        Return oResultado
                    End If
                    NombreEscaner = oGdPictureImaging.TwainGetDefaultSourceName(hwnd)
                    SetEscanerNombre(NombreEscaner)
                    If oGdPictureImaging.TwainHasFlatBed() Then
                        SetEscanerLampara(1)
                    Else
                        SetEscanerLampara(0)
                    End If
                    GuardarCambiosDeConfiguracion()
                End If
            Else
                Try
                    bAbierto = oGdPictureImaging.TwainOpenSource(hwnd, NombreEscaner)
                Catch ex As AccessViolationException
                    bAbierto = False
                End Try
            End If

            If bAbierto Then
                oResultado.Codigo = EResultado.Correcto
            Else
                Dim status As Integer = CInt(oGdPictureImaging.TwainGetState())
                oResultado = DirectCast(EstablecerResSegunEstatusGDPicture(status), Resultado)
                LiberarRecursosEscaner()
            End If
        Catch ex As Exception
            oResultado.Texto = ex.Message
            LiberarRecursosEscaner()
        End Try
        Return oResultado
    End Function


    Private Sub SetEscanerFormato()
        '''//ResolutionSet to 300 dpi
        If NombreEscaner.ToUpper.IndexOf("DSMOBILE 700") < 0 Then
            oGdPictureImaging.TwainSetResolution(300)
        Else
            ' The model matched above keeps its own resolution, clamped to 200 to 300 dpi: 150
            ' becomes 200, 600 becomes 300, and 240 is kept. All other models are fixed at
            ' 300.
            If oGdPictureImaging.TwainGetResolution() < 200 Then
                oGdPictureImaging.TwainSetResolution(200)
            ElseIf oGdPictureImaging.TwainGetResolution() > 300 Then
                oGdPictureImaging.TwainSetResolution(300)
            End If
        End If

        Select Case ColorImagen
            Case EnumColorImagen.Color
                oGdPictureImaging.TwainSetPixelType(TwainPixelType.TWPT_RGB)
            Case EnumColorImagen.BlancoyNegro
                oGdPictureImaging.TwainSetPixelType(TwainPixelType.TWPT_BW)
            Case EnumColorImagen.EscalaGrises
                oGdPictureImaging.TwainSetPixelType(TwainPixelType.TWPT_GRAY)
            ' ConfiguracionEscaner leaves the pixel type as the driver has it.
            Case EnumColorImagen.ConfiguracionEscaner
            Case Else
                oGdPictureImaging.TwainSetPixelType(TwainPixelType.TWPT_RGB)
        End Select

        oGdPictureImaging.TwainSetBitDepth(8)
    End Sub

    Private Sub SetEscanerFormatoDigiGen()
        '' Establece ResolutionSet a 200 dpi
        If CObj(OpenScanner()).Codigo <> EResultado.Correcto Then
            ' If the source cannot be reopened, these values are not written and no error is
            ' reported.
            LiberarRecursosEscaner()
            Exit Sub
        End If
        oGdPictureImaging.TwainSetResolution(200)
        '' Establece el PixelType a Blanco y Negro
        oGdPictureImaging.TwainSetPixelType(TwainPixelType.TWPT_BW)
        oGdPictureImaging.TwainSetBitDepth(1)
        LiberarRecursosEscaner()
    End Sub

    ''' <summary>
    ''' SetEscanerOrigenGetPasadas : Establece el origen de escaneado en Función si es duplex o no
    ''' </summary>
    ''' <param name="ePaperSuply"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetEscanerOrigenGetPasadas(ByVal ePaperSuply As eEscanerOrigenPapel) As Integer
        '' Variable de retorno
        Dim lngModoEscaneado As Integer = 1

        '' Si el escáner es Duplex de Cama Plana (ScanSnapS1500 Ricoh 800R) se indica al proceso de Escaneado que tiene que esperar
        '' Solo mostraremos la caratula cuando no procesemos una sola cara y el documento no sea un Pasaporte (los pasaportes
        '' no tienen que esperar el paso de pasaporte boca abajo para escanear el otro pasaporte, hasta el siguiente escaneo

        '' http://www.fujitsu.com/es/products/computing/peripheral/scanners/fi-series/fi-6140z/specifications/

        If GetEscanerNombre().ToUpper.Contains("800R") AndAlso GetEscanerNombre().ToUpper.Contains("PAPERSTREAM") Then
            ' For the model matched by both name fragments, the flag is set only when both
            ' faces are processed and the document is not a passport.
            If Not ProcesarUnaSolaCara AndAlso Not (glObtenerTipoDocEspecifico = ntnTipoDocumento.Pasaporte) Then
                glBorrarCaratulaPasaportesDuplex = True
            End If
        End If

        Select Case ePaperSuply
            Case eEscanerOrigenPapel.Automatico
                ' For Automatico without a lamp, a source that reports duplex scans both faces
                ' in one pass; otherwise the feeder is used in two passes. With a lamp, the
                ' flatbed is used in two passes, except for names matching the fragment below,
                ' where nothing is changed and one pass is returned.
                If GetEscanerLampara() = 0 Then
                    If oGdPictureImaging.TwainGetDuplexMode() > 0 Then
                        lngModoEscaneado = 1
                        oGdPictureImaging.TwainEnableDuplex(True)
                    Else
                        lngModoEscaneado = 2
                    End If
                    oGdPictureImaging.TwainSelectFeeder(True)
                    DesdeCamaPlana = False
                Else
                    If Not GetEscanerNombre().ToUpper.Contains("ALARIS") Then
                        '' Si se elige que el documento se ha escaneado desde la cámara plana se deshabilita el duplex y el feeder
                        oGdPictureImaging.TwainEnableDuplex(False)
                        oGdPictureImaging.TwainSelectFeeder(False)
                        DesdeCamaPlana = True
                        lngModoEscaneado = 2
                    End If
                End If
                '' Solo mostramos las dos caras si no estamos procesando variosDocumentos (si es un pasaporte)
                If ProcesarUnaSolaCara OrElse glObtenerTipoDocEspecifico = ntnTipoDocumento.Pasaporte Then
                    oGdPictureImaging.TwainEnableDuplex(False)
                    lngModoEscaneado = 1
                End If

            Case eEscanerOrigenPapel.ADF
                oGdPictureImaging.TwainEnableDuplex(False)
                oGdPictureImaging.TwainSelectFeeder(True)
                lngModoEscaneado = 2
                If ProcesarUnaSolaCara OrElse glObtenerTipoDocEspecifico = ntnTipoDocumento.Pasaporte Then
                    lngModoEscaneado = 1
                End If
                DesdeCamaPlana = False

            Case eEscanerOrigenPapel.CamaPlana
                oGdPictureImaging.TwainSelectFeeder(False)
                DesdeCamaPlana = True
                lngModoEscaneado = 2
                '' Solo mostramos las dos caras si no estamos procesando variosDocumentos (si es un pasaporte)
                If ProcesarUnaSolaCara OrElse glObtenerTipoDocEspecifico = ntnTipoDocumento.Pasaporte Then
                    lngModoEscaneado = 1
                End If

            Case eEscanerOrigenPapel.CamaPlana_Manual
                oGdPictureImaging.TwainSelectFeeder(False)
                lngModoEscaneado = 2
                '' Solo mostramos las dos caras si no estamos procesando variosDocumentos (si es un pasaporte)
                If ProcesarUnaSolaCara OrElse glObtenerTipoDocEspecifico = ntnTipoDocumento.Pasaporte Then
                    lngModoEscaneado = 1
                End If
                DesdeCamaPlana = True
            Case eEscanerOrigenPapel.ADF_DUPLEX
                '' Si es escáner de cama plana, con DUPLEX
                oGdPictureImaging.TwainEnableDuplex(True)
                oGdPictureImaging.TwainSelectFeeder(True)
                DesdeCamaPlana = False
                ' ADF_DUPLEX is always one pass; for single-face or passport scans only duplex
                ' is turned off.
                lngModoEscaneado = 1
                If ProcesarUnaSolaCara OrElse glObtenerTipoDocEspecifico = ntnTipoDocumento.Pasaporte Then
                    oGdPictureImaging.TwainEnableDuplex(False)
                End If

            Case Else
                ' Any other origin value is treated as feeder with duplex in one pass.
                oGdPictureImaging.TwainEnableDuplex(True)
                oGdPictureImaging.TwainSelectFeeder(True)
                DesdeCamaPlana = False
                '' Solo mostramos las dos caras si no estamos procesando variosDocumentos (si es un pasaporte)
                If ProcesarUnaSolaCara OrElse glObtenerTipoDocEspecifico = ntnTipoDocumento.Pasaporte Then
                    lngModoEscaneado = 1
                    oGdPictureImaging.TwainEnableDuplex(False)
                End If
        End Select

        Return lngModoEscaneado
    End Function

    ''' <summary>
    ''' SetEscanerTamañoPapel: 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetEscanerTamañoPapel()

        ' Capabilities are tried in order: border detection, then auto size, then a fixed
        ' layout by document type. Enderezar and RecortarTamaño are set True where the driver
        ' cannot straighten or crop, and are later passed to oFiltros.
        If oGdPictureImaging.TwainIsAutomaticBorderDetectionAvailable Then
            '' Habilita la propiedad
            oGdPictureImaging.TwainSetAutomaticBorderDetection(True)
            If oGdPictureImaging.TwainIsAutoSizeAvailable Then
                oGdPictureImaging.TwainSetAutoSize(True)
            End If
            If oGdPictureImaging.TwainIsAutomaticDeskewAvailable Then
                If Not NombreEscaner.ToUpper.Contains("FI-60") AndAlso Not NombreEscaner.ToUpper.Contains("FI60") AndAlso Not NombreEscaner.ToUpper.Contains("FI-65") AndAlso Not NombreEscaner.ToUpper.Contains("FI65") AndAlso Not NombreEscaner.ToUpper.Contains("FI-7160") AndAlso Not NombreEscaner.ToUpper.Contains("PAPERSTREAM") Then
                    oGdPictureImaging.TwainSetAutomaticDeskew(True)
                End If
                ' Enderezar follows only whether the deskew capability exists, not whether it
                ' was switched on for the models listed above.
                Enderezar = False
            Else
                Enderezar = True
            End If
            If oGdPictureImaging.TwainIsAutomaticRotationAvailable Then
                If Not NombreEscaner.ToUpper.Contains("FI-7160") AndAlso Not NombreEscaner.ToUpper.Contains("PAPERSTREAM") Then
                    oGdPictureImaging.TwainSetAutomaticRotation(True)
                Else
                    oGdPictureImaging.TwainSetAutomaticRotation(False)
                End If
            End If
            RecortarTamaño = False
        ElseIf oGdPictureImaging.TwainIsAutoSizeAvailable Then
            oGdPictureImaging.TwainSetAutoSize(True)
            RecortarTamaño = False
            '' Solo para El ScanSnap
            If oGdPictureImaging.TwainIsAutomaticDeskewAvailable Then
                oGdPictureImaging.TwainSetAutomaticDeskew(True)
                Enderezar = False
            Else
                '' En el caso de que no este habilitado se escanea el documento "enderezado", perdiendo área
                Enderezar = True
            End If
            If oGdPictureImaging.TwainIsAutomaticRotationAvailable Then
                oGdPictureImaging.TwainSetAutomaticRotation(True)
            End If
            '' Solo para El ScanSnap
        ElseIf glObtenerTipoDocEspecifico > 11 Then
            oGdPictureImaging.TwainResetImageLayout()
            RecortarTamaño = False
            Enderezar = True
        ElseIf Not RecortePorTamaño AndAlso Not glObtenerVariosDocumentos Then
            '' Si no estamos procesando varios documentos, recortamos el papel escaneado. ACTUALMENTE NO SE USA EL MÉTODO DE VarPapelDeadf
            oGdPictureImaging.TwainResetImageLayout()
            Dim oMedidas As ntnMedidasTwainPageLayout
            If glObtenerTipoDocEspecifico = ntnTipoDocumento.Desconocido Then
                '' ScanSnap
                Enderezar = True
                '' FUJITSU ADF y Cámara Plana
                RecortarTamaño = True
            Else
                Enderezar = True
                RecortarTamaño = False
                oMedidas = New ntnMedidasTwainPageLayout
                oMedidas.GetMedidasTwainPageLayout(glObtenerTipoDocEspecifico)
                oGdPictureImaging.TwainSetImageLayout(oMedidas.dbIzda, oMedidas.dbArriba, oMedidas.dbDcha, oMedidas.dbAbajo)
            End If
        Else
            '' Solo para El ScanSnap
            ' Enderezamos y Recortamos NO SON COMPATIBLE
            Enderezar = True
            RecortarTamaño = False
        End If

        '' Si estamos procesando varios Documentos, el escáner es de Formato Mixto, aunque sea de A4 a A8
        If glObtenerVariosDocumentos Then
            ' Several-documents mode overrides the choices above: cropping on, straightening
            ' off, layout reset, and the largest paper size offered. The 200 dpi set for A3 on
            ' the matched model replaces the 300 set earlier by SetEscanerFormato.
            RecortarTamaño = True
            Enderezar = False
            oGdPictureImaging.TwainResetImageLayout()
            If ObtenerTamañoPapelMasGrande() = TwainPaperSize.A3 AndAlso NombreEscaner.ToUpper.Contains("BROTHER") Then
                oGdPictureImaging.TwainSetResolution(200)
            End If
            oGdPictureImaging.TwainSetPaperSize(ObtenerTamañoPapelMasGrande)
        ElseIf (RecortePorTamaño) Then
            If (glObtenerTipoDocEspecifico <= 11) Then
                Dim oMedidas As ntnMedidasTwainPageLayout
                oMedidas = New ntnMedidasTwainPageLayout
                oMedidas.GetMedidasTwainPageLayout(glObtenerTipoDocEspecifico)
                oGdPictureImaging.TwainSetImageLayout(oMedidas.dbIzda, oMedidas.dbArriba, oMedidas.dbDcha, oMedidas.dbAbajo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Establece la visualización de la barrita de progreso dela Fujitsu Fi-6xxxx
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetEscanerInterfaz()
        ' Switching indicators off is unguarded, so a failure there reaches the caller's
        ' Catch. Switching them on ignores a source that rejects it.
        If Not glMostrarVentanaProgresoEscaner Then
            oGdPictureImaging.TwainSetIndicators(False)
        Else
            Try
                oGdPictureImaging.TwainSetIndicators(True)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' EstablecerProgreso: Si esta habilitado el Progreso, informa el máximo alcanzado, porque en el formulario q recoje este evento se puede cambiar con el Producer Consumer
    ''' </summary>
    ''' <param name="NivelDeProgreso"></param>
    ''' <remarks></remarks>
    Private Sub EstablecerProgreso(ByVal NivelDeProgreso As Integer)
        ' ReportProgress throws InvalidOperationException when WorkerReportsProgress is False,
        ' hence the check. Without a worker, progress is dropped silently.
        If m_BackGroundWorker IsNot Nothing Then
            If m_BackGroundWorker.WorkerReportsProgress Then
                m_BackGroundWorker.ReportProgress(NivelDeProgreso)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Names containing either fragment use twain_32.dll from the Windows folder when that file
    ''' exists. Every other case, and a missing file, passes an empty path.
    ''' </summary>
    Private Sub EstablecerRutaDSM()
        If Not String.IsNullOrEmpty(NombreEscaner) Then
            If NombreEscaner.ToUpper.Contains("TYPE") OrElse NombreEscaner.ToUpper.Contains("RICOH") Then
                Dim RT32 As String = RutaTwain32()
                If RT32 = "" Then
                    oGdPictureImaging.TwainSetDSMPath("")
                Else
                    oGdPictureImaging.TwainSetDSMPath(RT32)
                End If
                Exit Sub
            End If
        End If
        oGdPictureImaging.TwainSetDSMPath("")
    End Sub

    ''' <summary>
    ''' RutaTwain32: Devuelve la ruta del driver Twain
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RutaTwain32() As String

        Dim RT32 As String

        RT32 = System.Environment.GetFolderPath(Environment.SpecialFolder.Windows)
        If Not RT32.EndsWith("\") Then RT32 = RT32 & "\"
        RT32 = RT32 & "twain_32.dll"
        '' Si el driver Twain NO existe, devolvemos String vacio
        If Not File.Exists(RT32) Then
            RT32 = ""
        End If

        RutaTwain32 = RT32
    End Function

    ''' <summary>
    ''' Declared without As, so it returns Object and callers cast it back. Texto starts as the
    ''' last TWAIN result code and is replaced only for a failure at state 3. Mapping: -1 gives
    ''' RC_NOT_DS_FJTWAIN, 1 or 2 give RC_FAILURE, 3 gives RC_CANCEL after a cancel and
    ''' RC_FAILURE otherwise, and any other state gives RC_CANCEL.
    ''' </summary>
    Private Function EstablecerResSegunEstatusGDPicture(ByVal status As Integer)
        '' Tenemos que crear un nuevo método que transforme los estados en las constantes que usa el Twain
        Dim MyResultado As New Resultado With {.Codigo = EResultado.Correcto}
        MyResultado.Texto = oGdPictureImaging.TwainGetLastResultCode.ToString

        '=========================================
        '' Transformamos los Estados Erroneos de GdPicture en Errores de Twain
        '=========================================
        Select Case status
            Case -1
                MyResultado.Codigo = EResultado.RC_NOT_DS_FJTWAIN
            Case 1
                MyResultado.Codigo = EResultado.RC_FAILURE
            Case 2
                MyResultado.Codigo = EResultado.RC_FAILURE
            Case 3
                If oGdPictureImaging.TwainGetLastResultCode = TwainResultCode.TWRC_CANCEL Then
                    MyResultado.Codigo = EResultado.RC_CANCEL
                    Exit Select
                End If
                MyResultado.Codigo = EResultado.RC_FAILURE
                MyResultado.Texto = "Escáner apagado o desconectado. Falló la comunicación con el escáner"
            Case Else
                MyResultado.Codigo = EResultado.RC_CANCEL
        End Select

        Return MyResultado
    End Function

    ''' <summary>
    ''' LiberarImagenes: Libera el array de Imágenes, desde la posición Desde
    ''' </summary>
    ''' <param name="ImageID"></param>
    ''' <remarks></remarks>
    Private Sub LiberarImagenes(ByVal ImageID() As Integer, Optional ByVal Desde As Integer = 0)
        '' Cerramos el ImageID que está copiada
        For Pos As Integer = Desde To ImageID.GetUpperBound(0)
            oGdPictureImaging.ReleaseGdPictureImage(ImageID(Pos))
        Next
    End Sub

    ''' <summary>
    ''' LiberarRecursosEscaner : Cierra el driver de escaneo del escáner Twain   
    ''' EXISTE UNA CLASE PARECIDA en [clases Modernizacion/Mod_ModulosImagenes.vb]
    ''' </summary>
    ''' <remarks></remarks>
    Private Function LiberarRecursosEscaner() As Boolean
        '' el estado 3 = 2 (Driver Twain del fabricante Abierto)
        '' el estado 4 = 3 (Driver Twain del fabricante Cerrado y seleccionado (con el Motor esta desabilitado)
        Dim ResultadoControl As Boolean
        ' Returns True only when the state ends at TWAIN_PRESESSION. Any exception gives False
        ' and never propagates, so it can be called before every open, as the scan code does.
        Try
            If oGdPictureImaging.TwainGetState() >= 4 Then oGdPictureImaging.TwainCloseSource()
            oGdPictureImaging.TwainUnloadSourceManager(hwnd)
            ResultadoControl = (oGdPictureImaging.TwainGetState() = TwainStatus.TWAIN_PRESESSION)
        Catch ex As Exception
            ResultadoControl = False
        End Try
        Return ResultadoControl
    End Function

    Private Sub ComprobarCapacidaddelEscaner()
        Dim lngnrovalores As Integer
        Dim dbvalores As Double
        ''Return a The Number of Supported ADF Mode Values by the twain source
        lngnrovalores = oGdPictureImaging.TwainGetAvailableCapValuesCount(TwainCapabilities.CAP_PAPERDETECTABLE)
        For lngindice As Integer = 1 To lngnrovalores
            '' Return a Supported resolution of the twain source, e.g. '200' for a Scan at 200 Dpis.
            dbvalores = oGdPictureImaging.TwainGetAvailableCapValueNoNumeric(TwainCapabilities.CAP_PAPERDETECTABLE, lngindice)
            MsgBox("Supported value no: " & Str(lngindice) & " is: " & Str(dbvalores))
        Next

        oGdPictureImaging.TwainSetCapCurrentNumeric(TwainCapabilities.CAP_PAPERDETECTABLE, oGdPictureImaging.TwainGetCapItemType(TwainCapabilities.CAP_PAPERDETECTABLE), 0)

    End Sub

    Private Function ObtenerTamañoPapelMasGrande() As TwainPaperSize

        ' Returns A3 as soon as the source lists it; otherwise MAXSIZE, which is also returned
        ' if the query throws. Sizes are queried by position from 1 to the count.
        Dim oPaperSize As TwainPaperSize = TwainPaperSize.MAXSIZE
        Try
            Dim numCapValues As Integer = oGdPictureImaging.TwainGetAvailablePaperSizeCount
            For i As Integer = 1 To numCapValues
                If oGdPictureImaging.TwainGetAvailablePaperSizeNo(i) = TwainPaperSize.A3 Then
                    oPaperSize = TwainPaperSize.A3
                    Return oPaperSize
                ElseIf oGdPictureImaging.TwainGetAvailablePaperSizeNo(i) = TwainPaperSize.A3 Then
                    oPaperSize = TwainPaperSize.A4
                End If
            Next
        Catch
        End Try
        Return oPaperSize
    End Function

#End Region

End Class
