' Hosts a split identity-document viewer: the front image above the back image, plus a side panel
' with the extracted photo and signature, all shown in GdPicture viewers. CargarDocumento releases
' any previous images and loads each side as a raster image id or as a PDF. It reports failures
' through one bubbling routed event, picks which viewers to show and publishes the image details.
' DescargarDocumento copies the drawn areas back into the caller's zones and frees everything. The
' ids in the _Ptr fields, the two PDF objects and m_DocumentFormat are shared by the rotate, crop,
' deskew, export and area methods, which edit the in-memory image, ask the user to confirm and
' then write back to the source file. Layout lives in Status and is reapplied on every resize, and
' each layout method also toggles buttons on the main window.
Imports System.Text
Imports System.Security
Imports System.IO
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports GdPicture9
Imports System.Windows.Threading
Imports System.ComponentModel
Imports Lorvivex.DigiIdentidad.Core


Public Class UsrCtrlVisorDNIVertical
    Implements IUsrCtrlVisorDNI
    Implements INotifyPropertyChanged

#Region "Propiedades"


    ''' <summary>
    ''' The document passed to the last CargarDocumento. Its paths, NumOrden and rotation counters
    ''' drive every other method, and the rotate and crop methods write new paths and rotation
    ''' values back into it.
    ''' </summary>
    Private Property _DocumentoActual As ntnDocumentoIdentidad


    ''' <summary>
    ''' Current layout: Izquierda shows only the front viewer, Derecha only the back viewer, LosDos
    ''' both. The three Mostrar methods set it, and Loaded and SizeChanged read it to reapply the
    ''' layout.
    ''' </summary>
    Friend Property Status As Visor = Visor.LosDos
    Public Property TengoDocumentoCargado As Boolean = False
    ''' <summary>
    ''' Pixel rectangles of the single area on each side, filled through the area helper.
    ''' RecortarImagenesDocumento crops from them, and a confirmed crop resets its side to an empty
    ''' zone.
    ''' </summary>
    Friend ZonaAreaAnversoPixel As New ZonaImagen
    Friend ZonaAreaReversoPixel As New ZonaImagen




    Private _pictureImaging1 As GdPictureImaging
    ''' <summary>
    ''' Created on first use, so one raster engine instance owns every image id held in the _Ptr
    ''' fields. Direct uses of _pictureImaging1 elsewhere reach that same instance once this getter
    ''' has run.
    ''' </summary>
    Private Property _PictureImaging() As GdPictureImaging 'Clase para cargar los Tiffs con GdPicture
        Get
            If IsNothing(_pictureImaging1) Then _pictureImaging1 = New GdPictureImaging
            Return _pictureImaging1
        End Get
        Set(ByVal value As GdPictureImaging)
            _pictureImaging1 = value
        End Set
    End Property

    Private _pictureImagingPdf1 As GdPicturePDF 'Clase para cargar los Tiffs con GdPicture
    ''' <summary>
    ''' Holds the front side's PDF while one is loaded. It is kept apart from the back's object so
    ''' both documents stay open and each side's page rotation and incremental save go to its own
    ''' file.
    ''' </summary>
    Private Property _PictureImagingPdf() As GdPicturePDF 'Clase para cargar los Tiffs con GdPicture
        Get
            If IsNothing(_pictureImagingPdf1) Then _pictureImagingPdf1 = New GdPicturePDF
            Return _pictureImagingPdf1
        End Get
        Set(ByVal value As GdPicturePDF)
            _pictureImagingPdf1 = value
        End Set
    End Property

    Private _pictureImagingPdf21 As GdPicturePDF 'Clase para cargar los Tiffs con GdPicture
    ''' <summary>
    ''' The back side's PDF, loaded, page-selected and rotated independently of the front's.
    ''' </summary>
    Private Property _PictureImagingPdf2() As GdPicturePDF 'Clase para cargar los Tiffs con GdPicture
        Get
            If IsNothing(_pictureImagingPdf21) Then _pictureImagingPdf21 = New GdPicturePDF
            Return _pictureImagingPdf21
        End Get
        Set(ByVal value As GdPicturePDF)
            _pictureImagingPdf21 = value
        End Set
    End Property

    ''' <summary>
    ''' Image ids in the shared raster engine for the front, back, photo and signature. 0 means no
    ''' image. Each non-zero id is released before it is replaced and again on unload.
    ''' </summary>
    Private Property _PtrAnverso As Integer = 0
    Private Property _PtrReverso As Integer = 0
    Private Property _PtrFoto As Integer = 0
    Private Property _PtrFirma As Integer = 0
    ''' <summary>
    ''' Format detected for the front file on load. When it is PDF, both sides go through the PDF
    ''' branches of rotate, export and the temp-JPEG methods, whatever format the back has.
    ''' </summary>
    Private m_DocumentFormat As DocumentFormat
    ''' <summary>
    ''' Starts true when photo or signature extraction is enabled in the output settings.
    ''' MostrarFotos recomputes it after every load and every confirmed extraction.
    ''' </summary>
    Public Property MostrandoFotoYFirma As Boolean = OpcionesFormatoSalida.Default.ObtenerFoto OrElse OpcionesFormatoSalida.Default.ObtenerFirma


    ''' <summary>
    ''' Field initializers run in declaration order, so this copies the settings-based value already
    ''' computed for MostrandoFotoYFirma.
    ''' </summary>
    Private _VerFotoYFirma As Boolean = MostrandoFotoYFirma
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged so bindings follow it. MostrarFotos shows the photo panel only while
    ''' this is true.
    ''' </summary>
    Public Property VerFotoYFirma As Boolean
        Get
            Return _VerFotoYFirma
        End Get
        Set(ByVal value As Boolean)
            _VerFotoYFirma = value
            OnPropertyChanged("VerFotoYFirma")
        End Set
    End Property

    Protected Sub OnPropertyChanged(ByVal name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    ''' <summary>
    ''' Keys are uppercase extensions with the dot, so callers must uppercase before looking up:
    ''' "scan.jpg" gives ".JPG", which maps to JPEG. ".TIF" and ".TIFF" share TIFF, and ".JPG" and
    ''' ".JPEG" share JPEG.
    ''' </summary>
    Private Property _dic As New Dictionary(Of String, EnumFormatosImagen) From {{".BMP", EnumFormatosImagen.BMP},
                                                                        {".GIF", EnumFormatosImagen.GIF},
                                                                        {".J2K", EnumFormatosImagen.J2K},
                                                                        {".JBIG2", EnumFormatosImagen.JBIG2},
                                                                        {".JP2", EnumFormatosImagen.JP2},
                                                                        {".JPG", EnumFormatosImagen.JPEG},
                                                                        {".JPEG", EnumFormatosImagen.JPEG},
                                                                        {".PDF", EnumFormatosImagen.PDF},
                                                                        {".PDFA", EnumFormatosImagen.PDFA},
                                                                        {".PNG", EnumFormatosImagen.PNG},
                                                                        {".TIFF", EnumFormatosImagen.TIFF},
                                                                        {".TIF", EnumFormatosImagen.TIFF},
                                                                        {".WMF", EnumFormatosImagen.WMF}}

    ''' <summary>
    ''' Bubbling routed event. RaiseErrorLoadingImageEvent puts the failing Visor value into the
    ''' args' Source, so handlers read e.Source to learn which side failed.
    ''' </summary>
    Public Shared ReadOnly ErrorLoadingImageEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ErrorLoadingImage", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UsrCtrlVisorDNIVertical))

    ''' <summary>
    ''' Registered with an Action delegate as its handler type, so the custom event below can expose
    ''' that same delegate type through the interface.
    ''' </summary>
    Public Shared ReadOnly ActualizaImagenInfoEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ActualizaImagenInfo", RoutingStrategy.Bubble, GetType(Action(Of Object, ImagenInfoRoutedEventArgs)), GetType(UsrCtrlVisorDNIVertical))

    ''' <summary>
    ''' Maps the interface event onto the routed event, so handlers attached here take part in the
    ''' bubbling route.
    ''' </summary>
    Public Custom Event ErrorLoadingImage As RoutedEventHandler Implements IUsrCtrlVisorDNI.ErrorLoadingImage
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ErrorLoadingImageEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ErrorLoadingImageEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Same mapping for the image-info event. Handlers must have the Action(Of Object,
    ''' ImagenInfoRoutedEventArgs) shape.
    ''' </summary>
    Friend Custom Event ActualizaImagenInfo As Action(Of Object, ImagenInfoRoutedEventArgs) Implements IUsrCtrlVisorDNI.ActualizaImagenInfo 'ImagenInfoRoutedEventHandler Sustituyo por el delegado para solucionar el error
        AddHandler(ByVal value As Action(Of Object, ImagenInfoRoutedEventArgs))
            Me.AddHandler(ActualizaImagenInfoEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As Action(Of Object, ImagenInfoRoutedEventArgs))
            Me.RemoveHandler(ActualizaImagenInfoEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As ImagenInfoRoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Private Sub RaiseErrorLoadingImageEvent(ByVal Visor As Visor)

        ' The second constructor argument becomes the event's Source. It carries Izquierda,
        ' Derecha or LosDos rather than the control itself.
        Dim newEventArgs = New RoutedEventArgs(UsrCtrlVisorDNIVertical.ErrorLoadingImageEvent, Visor)
        Me.RaiseEvent(newEventArgs)
    End Sub

    Private Sub RaiseActualizaImageninfo(VisorImagenesInfo As VisorImagenesInfo)

        ' Wraps the collected image details so parent elements can refresh their info display
        ' after each load.
        Dim newEventArgs As New ImagenInfoRoutedEventArgs(UsrCtrlVisorDNIVertical.ActualizaImagenInfoEvent, VisorImagenesInfo)
        Me.RaiseEvent(newEventArgs)

    End Sub

#End Region

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        VisorGDPicture.BackColor = Color.FromArgb(OpcionesColores.Default.Color_BackGorund_Paneles.A, OpcionesColores.Default.Color_BackGorund_Paneles.R, OpcionesColores.Default.Color_BackGorund_Paneles.G, OpcionesColores.Default.Color_BackGorund_Paneles.B)
        ' The viewers take System.Drawing colors, so the panel background from the color settings
        ' is rebuilt channel by channel for each viewer. GridPrincipal_TargetUpdated repeats the
        ' same conversion later.
        Me.VisorGDPicture2.BackColor = Color.FromArgb(OpcionesColores.Default.Color_BackGorund_Paneles.A, OpcionesColores.Default.Color_BackGorund_Paneles.R, OpcionesColores.Default.Color_BackGorund_Paneles.G, OpcionesColores.Default.Color_BackGorund_Paneles.B)
        Me.VisorGDPictureFoto.BackColor = Color.FromArgb(OpcionesColores.Default.Color_BackGorund_Paneles.A, OpcionesColores.Default.Color_BackGorund_Paneles.R, OpcionesColores.Default.Color_BackGorund_Paneles.G, OpcionesColores.Default.Color_BackGorund_Paneles.B)
        Me.VisorGDPictureFirma.BackColor = Color.FromArgb(OpcionesColores.Default.Color_BackGorund_Paneles.A, OpcionesColores.Default.Color_BackGorund_Paneles.R, OpcionesColores.Default.Color_BackGorund_Paneles.G, OpcionesColores.Default.Color_BackGorund_Paneles.B)
        RegistrarControles()
        TraducirGDPicture() 'Debe estar despues de registrar controles
        ' All four viewers start fitted to their area. The load and layout methods set this again
        ' after content or size changes.
        VisorGDPicture.ZoomMode = ViewerZoomMode.ZoomModeFitToViewer
        VisorGDPicture2.ZoomMode = ViewerZoomMode.ZoomModeFitToViewer
        VisorGDPictureFirma.ZoomMode = ViewerZoomMode.ZoomModeFitToViewer
        VisorGDPictureFoto.ZoomMode = ViewerZoomMode.ZoomModeFitToViewer
        ' Rotations made through either viewer are written to that side's source file by these
        ' handlers.
        AddHandler VisorGDPicture.Rotation, AddressOf GuardarRotacionAnverso
        AddHandler VisorGDPicture2.Rotation, AddressOf GuardarRotacionReverso

    End Sub

    ''' <summary>
    ''' Shows the photo/signature column and narrows both viewers to one grid column, or hides it
    ''' and widens them to two. It returns at once while the back viewer's height is 0, as in the
    ''' front-only layout, leaving the panel as it was.
    ''' </summary>
    Public Sub MostrarFotos(ByVal DeboMostrar As Boolean, Optional ByVal ComprobarImagenesCargadas As Boolean = True)

        If Me.Visor2.Height = 0 Then Exit Sub

        '*************************************************************************
        If ComprobarImagenesCargadas Then
            ' With the check on, something must also be loaded. For example, DeboMostrar and
            ' VerFotoYFirma both true but _PtrFoto and _PtrFirma both 0 gives false, and the panel
            ' hides. Callers that have just set those ids pass False to skip the check.
            MostrandoFotoYFirma = DeboMostrar AndAlso ((_PtrFoto <> 0) Or (_PtrFirma <> 0)) AndAlso VerFotoYFirma
        Else
            MostrandoFotoYFirma = DeboMostrar AndAlso VerFotoYFirma
        End If
        If MostrandoFotoYFirma Then
            Me.FotoFirma.Visibility = Windows.Visibility.Visible
            Grid.SetColumnSpan(Visor2, 1)
            Grid.SetColumnSpan(Visor1, 1)
        Else
            Grid.SetColumnSpan(Visor1, 2)
            Grid.SetColumnSpan(Visor2, 2)
            Me.FotoFirma.Visibility = Windows.Visibility.Hidden
        End If
        '*************************************************************************
    End Sub

    ''' <summary>
    ''' Writes the front to a fixed temp file, overwritten on each call, and returns its path. A PDF
    ''' front is rendered by the viewer. A raster front needs a loaded image id; otherwise Nothing
    ''' is returned and nothing is written.
    ''' </summary>
    Public Function ObtenerTempPathAnversoJPG() As String

        Dim sDestino As String = System.IO.Path.GetTempPath & "tempAnverso.jpg"

        If m_DocumentFormat = DocumentFormat.DocumentFormatPDF Then
            VisorGDPicture.SaveDocumentToJPEG(sDestino, 100)
        Else
            If _PtrAnverso = 0 Then Return Nothing
            _PictureImaging.SaveAsJPEG(_PtrAnverso, sDestino)
        End If

        Return sDestino
    End Function

    Public Function ObtenerTempPathReversoJPG() As String


        ' Same as the front version but for the back, returning Nothing when there is no back
        ' path. The PDF test still uses the format detected for the front.
        If Not IsNothing(_DocumentoActual.RutaImagenReverso) AndAlso Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) Then

            Dim sDestino As String = System.IO.Path.GetTempPath & "tempReverso.jpg"
            If m_DocumentFormat = DocumentFormat.DocumentFormatPDF Then
                VisorGDPicture2.SaveDocumentToJPEG(sDestino, 100)
            Else
                If _PtrReverso = 0 Then Return Nothing
                _PictureImaging.SaveAsJPEG(_PtrReverso, sDestino)
            End If

            Return sDestino
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Hides the photo and signature crop, selection, crop, area and extract buttons on the main
    ''' window while a PDF is shown. A PDF leaves the raster ids those tools work on at 0.
    ''' </summary>
    Private Sub EsconderBotonesAlCargarDocumentoPDF()

        ' CType yields Nothing when there is no main window, and the check then skips the button
        ' changes.
        Dim win As Main = CType(Application.Current.MainWindow, Main)
        If win IsNot Nothing Then
            win.BtnCropFoto.Visibility = Windows.Visibility.Collapsed


            win.BtnCropFirma.Visibility = Windows.Visibility.Collapsed

            win.Selection.Visibility = Windows.Visibility.Collapsed
            win.Recortar.Visibility = Windows.Visibility.Collapsed
            win.Area.Visibility = Windows.Visibility.Collapsed
            win.Extraer.Visibility = Windows.Visibility.Collapsed

        End If

    End Sub

    ''' <summary>
    ''' Undoes the PDF hiding on unload. The photo and signature crop buttons come back only if
    ''' their extraction options are on.
    ''' </summary>
    Private Sub MostrarBotonesAlDescargarDocumentoPDF()

        Dim win As Main = CType(Application.Current.MainWindow, Main)
        If win IsNot Nothing Then
            If OpcionesFormatoSalida.Default.ObtenerFoto Then
                win.BtnCropFoto.Visibility = Windows.Visibility.Visible
            End If

            If OpcionesFormatoSalida.Default.ObtenerFirma Then
                win.BtnCropFirma.Visibility = Windows.Visibility.Visible
            End If

            win.Selection.Visibility = Windows.Visibility.Visible
            win.Recortar.Visibility = Windows.Visibility.Visible
            win.Area.Visibility = Windows.Visibility.Visible
            win.Extraer.Visibility = Windows.Visibility.Visible

        End If

    End Sub

    ''' <summary>
    ''' Loads a document into all four viewers, replacing the previous one. It releases the old ids,
    ''' then loads front, photo, signature and back, and raises one error event if anything failed.
    ''' It then picks a layout, sets the photo panel and publishes image info. Finally it reinserts
    ''' the given inch areas on viewers that have no regions, so zones filled by DescargarDocumento
    ''' restore areas across a reload.
    ''' </summary>
    Public Sub CargarDocumento(ByRef documento As ntnDocumentoIdentidad, Optional ByRef ZonaAreaAnverso As ZonaImagenInches = Nothing, Optional ByRef ZonaAreaReverso As ZonaImagenInches = Nothing)

        Me.IsEnabled = True
        TengoDocumentoCargado = True
        _DocumentoActual = documento
        Dim formato As DocumentFormat
        Dim hayErrores As Boolean = False
        ' Side to blame in the error event. Front, photo and signature failures leave it at
        ' Izquierda.
        Dim bRaisarEventoerror As Visor = Visor.Izquierda

        ' Every previous id is released first, including one taken from a numeric path, so a
        ' reload does not keep the old images alive.
        _PictureImaging.ReleaseGdPictureImage(_PtrAnverso)
        _PictureImaging.ReleaseGdPictureImage(_PtrReverso)
        _PictureImaging.ReleaseGdPictureImage(_PtrFoto)
        _PictureImaging.ReleaseGdPictureImage(_PtrFirma)

        _PtrAnverso = 0
        _PtrReverso = 0
        _PtrFoto = 0
        _PtrFirma = 0

        'Cargo el anverso (Visor 1)
        If Not IsNothing(_DocumentoActual.RutaImagenAnverso) Then

            VisorGDPicture.ZoomMode = ViewerZoomMode.ZoomModeFitToViewer

            ' With a positive NumOrden, a numeric path holds an image id already in the engine.
            ' For example "17" is displayed directly as id 17 without reading a file. The format
            ' is then unknown, so later methods take their raster branches.
            If _DocumentoActual.NumOrden > 0 AndAlso IsNumeric(_DocumentoActual.RutaImagenAnverso) Then
                _PtrAnverso = CInt(_DocumentoActual.RutaImagenAnverso)
                m_DocumentFormat = DocumentFormat.DocumentFormatUNKNOWN
                VisorGDPicture.DisplayFromGdPictureImage(_PtrAnverso)
                bRaisarEventoerror = Visor.Izquierda
            Else
                ' Otherwise the format is read from the file: a PDF goes to the PDF object,
                ' anything else becomes a raster id.
                formato = _PictureImaging.GetDocumentFormatFromFile(_DocumentoActual.RutaImagenAnverso)

                If formato = DocumentFormat.DocumentFormatPDF Then
                    If _PictureImagingPdf.LoadFromFile(_DocumentoActual.RutaImagenAnverso, True) = GdPictureStatus.OK Then
                        'Asignamos el cargado formato de documento desde archivo a la propiedad
                        m_DocumentFormat = formato
                        VisorGDPicture.DisplayFromGdPicturePDF(_PictureImagingPdf)
                        bRaisarEventoerror = Visor.Izquierda
                        ' The raster-only tools are hidden as soon as either side turns out to be
                        ' a PDF.
                        EsconderBotonesAlCargarDocumentoPDF()

                    Else
                        hayErrores = True
                    End If
                Else
                    _PtrAnverso = _PictureImaging.CreateGdPictureImageFromFile(_DocumentoActual.RutaImagenAnverso)

                    ' Success is judged from the engine's last status, not from the returned id.
                    If _PictureImaging.GetStat = GdPictureStatus.OK Then
                        'Asignamos el cargado formato de documento desde archivo a la propiedad
                        m_DocumentFormat = formato
                        VisorGDPicture.DisplayFromGdPictureImage(_PtrAnverso)
                        bRaisarEventoerror = Visor.Izquierda
                    Else
                        ' On failure the viewer is emptied so the previous document does not stay
                        ' on screen.
                        VisorGDPicture.CloseDocument()
                        VisorGDPicture.Clear()
                        bRaisarEventoerror = Visor.Izquierda

                        hayErrores = True
                    End If

                End If

            End If

        Else
            VisorGDPicture.CloseDocument()
            VisorGDPicture.Clear()
            _PtrAnverso = 0
        End If

        ' Photo and signature load only as raster images from their paths. A failure of either is
        ' reported against the front side.
        If Not IsNothing(_DocumentoActual.RutaImagenFoto) Then
            _PtrFoto = _PictureImaging.CreateGdPictureImageFromFile(_DocumentoActual.RutaImagenFoto)

            If _PictureImaging.GetStat = GdPictureStatus.OK Then
                VisorGDPictureFoto.DisplayFromGdPictureImage(_PtrFoto)
            Else
                hayErrores = True
                bRaisarEventoerror = Visor.Izquierda
            End If
        Else
            VisorGDPictureFoto.CloseDocument()
            VisorGDPictureFoto.Clear()
            _PtrFoto = 0
        End If

        If Not IsNothing(_DocumentoActual.RutaImagenFirma) Then
            _PtrFirma = _PictureImaging.CreateGdPictureImageFromFile(_DocumentoActual.RutaImagenFirma)
            If _PictureImaging.GetStat = GdPictureStatus.OK Then
                VisorGDPictureFirma.DisplayFromGdPictureImage(_PtrFirma)
            Else
                hayErrores = True
                bRaisarEventoerror = Visor.Izquierda
            End If
        Else
            VisorGDPictureFirma.CloseDocument()
            VisorGDPictureFirma.Clear()
            _PtrFirma = 0
        End If

        'Cargo la imagen(Visor2)
        If Not IsNothing(_DocumentoActual.RutaImagenReverso) AndAlso Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) Then

            VisorGDPicture2.ZoomMode = ViewerZoomMode.ZoomModeFitToViewer

            If _DocumentoActual.NumOrden > 0 AndAlso IsNumeric(_DocumentoActual.RutaImagenReverso) Then
                _PtrReverso = CInt(_DocumentoActual.RutaImagenReverso)
                VisorGDPicture2.DisplayFromGdPictureImage(_PtrReverso)
            Else
                formato = _PictureImaging.GetDocumentFormatFromFile(_DocumentoActual.RutaImagenReverso)

                If formato = DocumentFormat.DocumentFormatPDF Then
                    If _PictureImagingPdf2.LoadFromFile(_DocumentoActual.RutaImagenReverso, True) = GdPictureStatus.OK Then
                        ' When the back's PDF has more than one page, page 2 is shown, so one
                        ' two-page PDF can serve for both sides.
                        If _PictureImagingPdf2.GetPageCount > 1 Then _PictureImagingPdf2.SelectPage(2)
                        VisorGDPicture2.DisplayFromGdPicturePDF(_PictureImagingPdf2)

                        EsconderBotonesAlCargarDocumentoPDF()

                    Else
                        ' A back failure on its own reports Derecha. If the front, photo or
                        ' signature already failed, it reports LosDos. For example, front OK and
                        ' back unreadable gives Derecha.
                        If Not hayErrores Then
                            bRaisarEventoerror = Visor.Derecha
                        Else
                            bRaisarEventoerror = Visor.LosDos
                        End If
                        hayErrores = True
                    End If
                Else
                    _PtrReverso = _PictureImaging.CreateGdPictureImageFromFile(_DocumentoActual.RutaImagenReverso)

                    If _PictureImaging.GetStat = GdPictureStatus.OK Then
                        VisorGDPicture2.DisplayFromGdPictureImage(_PtrReverso)
                    Else
                        If Not hayErrores Then
                            bRaisarEventoerror = Visor.Derecha
                        Else
                            bRaisarEventoerror = Visor.LosDos
                        End If
                        hayErrores = True
                    End If
                End If
            End If
        Else
            ' Without a back path the back viewer is emptied and its id cleared, so later methods
            ' skip the back.
            VisorGDPicture2.CloseDocument()
            VisorGDPicture2.Clear()
            _PtrReverso = 0
        End If

        ' Raised once, after every side has been tried, so handlers see the combined result.
        If hayErrores = True Then
            RaiseErrorLoadingImageEvent(bRaisarEventoerror)
        End If


        ' This document type always uses the front-only layout, whatever the sides and settings.
        If _DocumentoActual.TipoDeDocumento = ntnTipoDocumento.DocumentacionPensionesAlimenticias Then
            MostrarSoloVisor1()
        Else


            ' With no paths at all, both viewers are shown. With both sides, the CaraAMostrar
            ' setting decides. With only a back, the back viewer is shown. Otherwise, for example
            ' a front with no back, the front fills the control unless a photo or signature
            ' exists, in which case both viewers are shown.
            If IsNothing(_DocumentoActual.RutaImagenAnverso) And IsNothing(_DocumentoActual.RutaImagenReverso) Then
                'En principio cuando lo cargo pongo los 2 visores visibles
                MostrarAmbosVisores()
            ElseIf Not IsNothing(_DocumentoActual.RutaImagenAnverso) AndAlso Not IsNothing(_DocumentoActual.RutaImagenReverso) AndAlso Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) Then
                '--- Si tenemos seleccionada esta opcion, ocultaremos uno de los visores

                If OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloAnverso Then
                    MostrarSoloVisor1()
                ElseIf OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloReverso Then

                    MostrarSoloVisor2()
                Else
                    MostrarAmbosVisores()
                End If
            ElseIf IsNothing(_DocumentoActual.RutaImagenAnverso) AndAlso Not IsNothing(_DocumentoActual.RutaImagenReverso) AndAlso Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) Then
                MostrarSoloVisor2()
            ElseIf _PtrFoto = 0 And _PtrFirma = 0 Then
                MostrarSoloVisor1()
                VisorGDPicture.ZoomMode = ViewerZoomMode.ZoomModeFitToViewer
            Else
                MostrarAmbosVisores()
            End If
        End If

        ' The loaded check is skipped (False) because the pointers were just tested here.
        If _PtrFoto = 0 AndAlso _PtrFirma = 0 Then
            MostrandoFotoYFirma = False
            MostrarFotos(False, False)
        Else
            MostrandoFotoYFirma = True
            MostrarFotos(True, False)
        End If

        ' Gathered after the layout is chosen, because the back path is reported only while both
        ' viewers are shown.
        Dim VisorImagenesInfo As VisorImagenesInfo = RecopilarInformacionImagen()
        RaiseActualizaImageninfo(VisorImagenesInfo)

        'Insertamos las areas anteriormente dibujadas sin perder las cambiadas.
        If VisorGDPicture.RegionCount <= 0 AndAlso Not IsNothing(ZonaAreaAnverso) Then InsertarAreaVisor1(ZonaAreaAnverso)
        ' The zones are only read here. They are ByRef so callers can pass the same variables that
        ' DescargarDocumento filled.
        If VisorGDPicture2.RegionCount <= 0 AndAlso Not IsNothing(ZonaAreaReverso) Then InsertarAreaVisor2(ZonaAreaReverso)

    End Sub

    ''' <summary>
    ''' Copies the single area of each side into the caller's inch zones, then frees every image id
    ''' and both PDFs and clears all viewers. The copy must come first because it reads the regions
    ''' from the viewers cleared afterwards. A viewer without exactly one region leaves its zone
    ''' unchanged.
    ''' </summary>
    Public Sub DescargarDocumento(ByRef ZonaAreaAnverso As ZonaImagenInches, ByRef ZonaAreaReverso As ZonaImagenInches)
        ' Each step runs even if an earlier one fails, so a failed release or close does not stop
        ' the rest of the cleanup.
        On Error Resume Next

        TengoDocumentoCargado = False
        Sincronizar_ZonaArea_AreaVisor1(ZonaAreaAnverso)
        Sincronizar_ZonaArea_AreaVisor2(ZonaAreaReverso)

        _PictureImaging.ReleaseGdPictureImage(_PtrAnverso)
        _PictureImaging.ReleaseGdPictureImage(_PtrReverso)
        _PictureImaging.ReleaseGdPictureImage(_PtrFoto)
        _PictureImaging.ReleaseGdPictureImage(_PtrFirma)

        _PictureImagingPdf.CloseDocument()
        _PictureImagingPdf2.CloseDocument()

        VisorGDPicture.CloseDocument()
        VisorGDPicture.Clear()

        VisorGDPicture2.CloseDocument()
        VisorGDPicture2.Clear()

        VisorGDPictureFoto.CloseDocument()
        VisorGDPictureFoto.Clear()

        VisorGDPictureFirma.CloseDocument()
        VisorGDPictureFirma.Clear()

        'Tenemos que reiniciar el estado de los visores por si venimos de un panorama de Unico Visor con el otro oculto y no puedo mostrar areas.
        MostrarAmbosVisores()

        ' Ids are zeroed after release so a later load or unload does not release them a second
        ' time.
        _PtrAnverso = 0
        _PtrReverso = 0
        _PtrFoto = 0
        _PtrFirma = 0

        MostrarBotonesAlDescargarDocumentoPDF()

    End Sub

    ''' <summary>
    ''' Splits the height evenly, leaving 2 units per viewer: ActualHeight 600 gives two viewers of
    ''' 298.
    ''' </summary>
    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded

        If Me.Status = Visor.LosDos Then
            Me.Visor1.Height = Me.ActualHeight / 2 - 2
            Me.Visor2.Height = Me.ActualHeight / 2 - 2
        End If

    End Sub

    ''' <summary>
    ''' Front-only layout. The front viewer takes the full height and both grid columns, the back
    ''' viewer collapses to height 0, and main-window buttons switch to front-only tools.
    ''' </summary>
    Public Sub MostrarSoloVisor1()

        Me.Status = Visor.Izquierda

        Me.Visor1.Height = Me.ActualHeight
        Grid.SetColumnSpan(Visor1, 2)

        ' A back height of 0 is also what makes MostrarFotos return early in this layout.
        Me.Visor2.Height = 0
        VisorGDPicture.ZoomMode = ViewerZoomMode.ZoomModeFitToViewer


        Dim win As Main = CType(Application.Current.MainWindow, Main)
        If win IsNot Nothing Then

            win.BtnRotateReverso.Visibility = Windows.Visibility.Collapsed
            win.BtnRotateAmbasCarasSplit2.Visibility = Windows.Visibility.Collapsed

            win.BtnCropAnverso.Visibility = Windows.Visibility.Visible
            win.BtnCropREverso.Visibility = Windows.Visibility.Collapsed
            win.BtnCropAmbas.Visibility = Windows.Visibility.Collapsed

            win.BtnRotateAnverso.Visibility = Windows.Visibility.Visible
            win.BtnEliminarAreas_Anverso.Visibility = Windows.Visibility.Visible
            win.BtnEliminarAreas_Reverso.Visibility = Windows.Visibility.Collapsed

            win.BtnEnderezar_Anverso.Visibility = Windows.Visibility.Visible
            win.BtnEnderezar_Reverso.Visibility = Windows.Visibility.Collapsed
            win.BtnEnderar_Ambos.Visibility = Windows.Visibility.Collapsed


            win.BtnCropAnverso.Visibility = Windows.Visibility.Visible
            win.BtnCropREverso.Visibility = Windows.Visibility.Collapsed
            win.BtnCropAmbas.Visibility = Windows.Visibility.Collapsed

        End If


    End Sub

    ''' <summary>
    ''' Back-only layout. The front collapses to height 0 and the back takes the height minus 4, so
    ''' 600 gives 596. The back keeps one column when a photo or signature is loaded and shown,
    ''' leaving the other for the panel; otherwise it spans both and the panel is hidden.
    ''' </summary>
    Public Sub MostrarSoloVisor2()

        Me.Status = Visor.Derecha
        Me.Visor1.Height = 0
        If (_PtrFoto = 0 And _PtrFirma = 0) OrElse (MostrandoFotoYFirma = False) Then
            Me.FotoFirma.Visibility = Windows.Visibility.Hidden
            Grid.SetColumnSpan(Visor2, 2)
        Else
            Grid.SetColumnSpan(Visor2, 1)
        End If
        Me.Visor2.Height = Me.ActualHeight - 4
        VisorGDPicture2.ZoomMode = ViewerZoomMode.ZoomModeFitToViewer

        Dim win As Main = CType(Application.Current.MainWindow, Main)
        If win IsNot Nothing Then

            win.BtnRotateAnverso.Visibility = Windows.Visibility.Collapsed
            win.BtnRotateAmbasCarasSplit2.Visibility = Windows.Visibility.Collapsed
            win.BtnCropAnverso.Visibility = Windows.Visibility.Collapsed
            win.BtnCropREverso.Visibility = Windows.Visibility.Visible
            win.BtnCropAmbas.Visibility = Windows.Visibility.Collapsed
            win.BtnRotateReverso.Visibility = Windows.Visibility.Visible
            win.BtnEliminarAreas_Reverso.Visibility = Windows.Visibility.Visible
            win.BtnEliminarAreas_Anverso.Visibility = Windows.Visibility.Collapsed
            win.BtnEnderezar_Reverso.Visibility = Windows.Visibility.Visible
            win.BtnEnderezar_Anverso.Visibility = Windows.Visibility.Collapsed
            win.BtnEnderar_Ambos.Visibility = Windows.Visibility.Collapsed
            win.BtnCropREverso.Visibility = Windows.Visibility.Visible
            win.BtnCropAnverso.Visibility = Windows.Visibility.Collapsed
            win.BtnCropAmbas.Visibility = Windows.Visibility.Collapsed

        End If


    End Sub

    ''' <summary>
    ''' Status is set even when the control has no height yet, so the first SizeChanged applies this
    ''' layout once the control is measured. Columns follow the same photo-panel rule as
    ''' MostrarSoloVisor2, and heights are split as on Loaded.
    ''' </summary>
    Public Sub MostrarAmbosVisores()

        Me.Status = Visor.LosDos

        If Me.ActualHeight > 0 Then
            If (_PtrFoto = 0 And _PtrFirma = 0) OrElse (MostrandoFotoYFirma = False) Then
                Grid.SetColumnSpan(Visor1, 2)
                Grid.SetColumnSpan(Visor2, 2)
            Else
                Grid.SetColumnSpan(Visor1, 1)
                Grid.SetColumnSpan(Visor2, 1)
            End If
            Me.Visor1.Height = Me.ActualHeight / 2 - 2
            Me.Visor2.Height = Me.ActualHeight / 2 - 2

            VisorGDPicture.ZoomMode = ViewerZoomMode.ZoomModeFitToViewer
            VisorGDPicture2.ZoomMode = ViewerZoomMode.ZoomModeFitToViewer

            Dim win As Main = CType(Application.Current.MainWindow, Main)

            If win IsNot Nothing Then

                win.BtnRotateAnverso.Visibility = Windows.Visibility.Visible
                ' In single-side scanning mode the back viewer stays visible, but every back and
                ' both-sides tool is hidden.
                If OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
                    win.BtnRotateAmbasCarasSplit2.Visibility = Windows.Visibility.Collapsed
                    win.BtnRotateReverso.Visibility = Windows.Visibility.Collapsed

                    win.BtnEliminarAreas_Reverso.Visibility = Windows.Visibility.Collapsed
                    win.BtnCropREverso.Visibility = Windows.Visibility.Collapsed
                    win.BtnCropAmbas.Visibility = Windows.Visibility.Collapsed
                    win.BtnEnderezar_Reverso.Visibility = Windows.Visibility.Collapsed
                    win.BtnEnderar_Ambos.Visibility = Windows.Visibility.Collapsed
                Else
                    win.BtnRotateAmbasCarasSplit2.Visibility = Windows.Visibility.Visible
                    win.BtnRotateReverso.Visibility = Windows.Visibility.Visible
                    win.BtnEliminarAreas_Reverso.Visibility = Windows.Visibility.Visible
                    win.BtnCropREverso.Visibility = Windows.Visibility.Visible
                    win.BtnCropAmbas.Visibility = Windows.Visibility.Visible
                    win.BtnEnderezar_Reverso.Visibility = Windows.Visibility.Visible
                    win.BtnEnderar_Ambos.Visibility = Windows.Visibility.Visible
                End If

                win.BtnRotateAnverso.Visibility = Windows.Visibility.Visible
                win.BtnEliminarAreas_Anverso.Visibility = Windows.Visibility.Visible
                win.BtnCropAnverso.Visibility = Windows.Visibility.Visible
                win.BtnEnderezar_Anverso.Visibility = Windows.Visibility.Visible

            End If


        End If


    End Sub





#Region "CARGAR DEL VISOR LOS PDF"

    ''' <summary>
    ''' Registers three keys with the imaging library's license manager, before the viewers are
    ''' translated. The first two strings are appended to SecureStrings one character at a time in
    ''' reverse order, then read back through a BSTR with the original length, so the text
    ''' registered is each string reversed. The third string is registered as written.
    ''' </summary>
    Private Sub RegistrarControles()
        Dim c1 = "GDPICTURE_LICENSE_KEY_1"
        Dim c2 = "GDPICTURE_LICENSE_KEY_2"

        Dim key1 As SecureString = New SecureString
        Dim key2 As SecureString = New SecureString

        c1.Reverse.ToList.ForEach(Sub(c As Char) key1.AppendChar(c))
        c2.Reverse.ToList.ForEach(Sub(c As Char) key2.AppendChar(c))

        Dim ptrClave1 As IntPtr = Marshal.SecureStringToBSTR(key1)
        Dim ptrClave2 As IntPtr = Marshal.SecureStringToBSTR(key2)

        Dim Cons0292 As String = "GDPICTURE_LICENSE_KEY_3"

        Dim LicenseManager As GdPicture9.LicenseManager = New GdPicture9.LicenseManager()

        LicenseManager.RegisterKEY(Marshal.PtrToStringAuto(ptrClave1, c1.Length))
        LicenseManager.RegisterKEY(Marshal.PtrToStringAuto(ptrClave2, c2.Length))

        LicenseManager.RegisterKEY(Cons0292)

    End Sub

    ''' <summary>
    ''' Applies UtilidadesDGPicture's translation to each of the four viewers.
    ''' </summary>
    Private Sub TraducirGDPicture()
        Dim oGDPicture As New UtilidadesDGPicture
        oGDPicture.TraducirVisor(VisorGDPicture)
        oGDPicture.TraducirVisor(VisorGDPicture2)
        oGDPicture.TraducirVisor(VisorGDPictureFoto)
        oGDPicture.TraducirVisor(VisorGDPictureFirma)

    End Sub

#End Region

    ''' <summary>
    ''' Reapplies the current layout after every resize, because the heights are fixed numbers
    ''' computed from ActualHeight. Each branch sets Status to the value it tested, so only one
    ''' runs.
    ''' </summary>
    Private Sub UserControl_SizeChanged(ByVal sender As Object, ByVal e As System.Windows.SizeChangedEventArgs) Handles MyBase.SizeChanged

        If Me.Status = Visor.Izquierda Then
            MostrarSoloVisor1()
        End If

        If Me.Status = Visor.Derecha Then
            MostrarSoloVisor2()
        End If

        If Me.Status = Visor.LosDos Then
            MostrarAmbosVisores()
        End If


    End Sub

    ''' <summary>
    ''' Reads the panel color setting again and applies it to all four viewers, so a changed setting
    ''' reaches them when this binding target updates.
    ''' </summary>
    Private Sub GridPrincipal_TargetUpdated(ByVal sender As Object, ByVal e As System.Windows.Data.DataTransferEventArgs)

        Dim miColor As System.Drawing.Color = Color.FromArgb(OpcionesColores.Default.Color_BackGorund_Paneles.A, OpcionesColores.Default.Color_BackGorund_Paneles.R, OpcionesColores.Default.Color_BackGorund_Paneles.G, OpcionesColores.Default.Color_BackGorund_Paneles.B)

        VisorGDPicture.BackColor = miColor
        VisorGDPicture2.BackColor = miColor
        VisorGDPictureFoto.BackColor = miColor
        VisorGDPictureFirma.BackColor = miColor

    End Sub


    ''' <summary>
    ''' Rotates the front, the back or both: intCaras 0 means both, 1 only the front, 2 only the
    ''' back. The RotateFlipType maps to 0, 90, 180 or 270 degrees, and any other value to 0. The
    ''' side's rotation counter advances modulo 360: 270 then 180 gives 450 Mod 360 = 90.
    ''' </summary>
    Public Sub RotarImagenes(intRotacion As RotateFlipType, intCaras As Integer)

        If Not IsNothing(_DocumentoActual) Then
            Dim intAngulo As Integer = 0

            Select Case intRotacion
                Case RotateFlipType.RotateNoneFlipNone
                    intAngulo = 0
                Case RotateFlipType.Rotate90FlipNone
                    intAngulo = 90
                Case RotateFlipType.Rotate270FlipNone
                    intAngulo = 270
                Case RotateFlipType.Rotate180FlipNone
                    intAngulo = 180
                Case Else '---Si hemos cancelado o algo indeterminado, rotación para atrás
                    intAngulo = 0
            End Select

            ' PDF pages are rotated in the side's PDF object and saved incrementally to the source
            ' file. The front's counter moves only when its save returns OK; the back's counter is
            ' advanced after its save without checking the result.
            If m_DocumentFormat = DocumentFormat.DocumentFormatPDF Then
                If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenAnverso) AndAlso intCaras < 2 Then
                    Me.VisorGDPicture.RemoveAllRegions()
                    _PictureImagingPdf.RotatePage(intAngulo)
                    Me.VisorGDPicture.Redraw()
                    If _PictureImagingPdf.SaveToFileInc(_DocumentoActual.RutaImagenAnverso) = GdPictureStatus.OK Then
                        _DocumentoActual.RotacionCaraA = (_DocumentoActual.RotacionCaraA + intAngulo) Mod 360
                    End If
                End If

                If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) AndAlso (intCaras = 0 OrElse intCaras = 2) Then
                    Me.VisorGDPicture2.RemoveAllRegions()
                    _PictureImagingPdf2.RotatePage(intAngulo)
                    Me.VisorGDPicture2.Redraw()
                    _PictureImagingPdf2.SaveToFileInc(_DocumentoActual.RutaImagenReverso)
                    _DocumentoActual.RotacionCaraB = (_DocumentoActual.RotacionCaraB + intAngulo) Mod 360
                End If
            Else
                ' Raster sides are rotated by the viewer, and the Rotation handlers wired in the
                ' constructor then save the image to its file.
                Dim blnReloadDoument As Boolean = False
                Dim ZonaAreaAnversoInch As New ZonaImagenInches
                Dim ZonaAreaReversoInch As New ZonaImagenInches
                If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenAnverso) AndAlso intCaras < 2 Then

                    'Si tenemos areas en el anverso, descargamos el documento y lo recargamos al finalizar.
                    If Me.VisorGDPicture.RegionCount = 1 Then
                        ' Only a single area survives the rotation. Its inch zone is captured
                        ' before the regions are removed; with several regions they are removed
                        ' and not restored.
                        blnReloadDoument = True
                        Me.Sincronizar_ZonaArea_AreaVisor1(ZonaAreaAnversoInch)
                    End If
                    Me.VisorGDPicture.RemoveAllRegions()
                    Me.VisorGDPicture.Rotate(intRotacion)
                    _DocumentoActual.RotacionCaraA = (_DocumentoActual.RotacionCaraA + intAngulo) Mod 360
                End If

                If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) Then
                    If intCaras = 0 OrElse intCaras = 2 Then
                        'Si tenemos areas en el reverso, descargamos el documento y lo recargamos al finalizar.
                        If Me.VisorGDPicture2.RegionCount = 1 Then
                            blnReloadDoument = True
                            Me.Sincronizar_ZonaArea_AreaVisor2(ZonaAreaReversoInch)
                        End If
                        Me.VisorGDPicture2.RemoveAllRegions()
                        Me.VisorGDPicture2.Rotate(intRotacion)
                        _DocumentoActual.RotacionCaraB = (_DocumentoActual.RotacionCaraB + intAngulo) Mod 360
                    End If
                End If

                If blnReloadDoument = True Then

                    'Si tenemos que recargar el documento lo hacemos.
                    Me.DescargarDocumento(ZonaAreaAnversoInch, ZonaAreaReversoInch)
                    ' DescargarDocumento runs after the regions were removed, so its own sync
                    ' leaves these zones untouched, and CargarDocumento reinserts them on the
                    ' reloaded images.
                    Me.CargarDocumento(_DocumentoActual, ZonaAreaAnversoInch, ZonaAreaReversoInch)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes each side next to the chosen path, with ".anv" or ".rev" before the uppercased
    ''' extension: "C:\out\doc.png" gives "C:\out\doc.anv.PNG" and "C:\out\doc.rev.PNG". Raster
    ''' sides go through GuardarCambiosImg. PDF sides are saved by the viewer for .PDF and .JPG; for
    ''' other extensions they are rendered to a temp JPEG, loaded as a raster id, converted and
    ''' released.
    ''' </summary>
    Public Sub ExportarImagenes(ByVal sRutaGuardarComo As String)

        If Not String.IsNullOrEmpty(sRutaGuardarComo) Then


            Dim extGuardarComo As String = Path.GetExtension(sRutaGuardarComo).ToUpper
            Dim fileInputNamePath As String = System.IO.Path.GetFileNameWithoutExtension(sRutaGuardarComo)
            Dim RutaSinNombre As String = Path.GetDirectoryName(sRutaGuardarComo) & "\"
            fileInputNamePath = RutaSinNombre & fileInputNamePath

            'Reconvertimos los archivos con la nueva extensión y la ruta + nombre con .anv / .rev
            If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenAnverso) Then
                Dim SeleccionGuardarComo As String = fileInputNamePath & ".anv" & extGuardarComo
                If m_DocumentFormat = DocumentFormat.DocumentFormatPDF Then
                    If extGuardarComo = ".PDF" Then
                        VisorGDPicture.SaveDocumentToPDF(SeleccionGuardarComo)
                    Else
                        ' ".JPEG" is not matched here, so it takes the temp-file route below like
                        ' any other raster format.
                        If extGuardarComo = ".JPG" Then
                            VisorGDPicture.SaveDocumentToJPEG(SeleccionGuardarComo, 100)
                        Else
                            Dim iIAnversoRutaEXT As Integer = 0
                            Dim sDestino As String = System.IO.Path.GetTempPath & "tempAnverso.jpg"
                            VisorGDPicture.SaveDocumentToJPEG(sDestino, 100)
                            ' The rendered JPEG becomes a temporary raster id so GuardarCambiosImg
                            ' can convert it. The source path argument is ignored because a
                            ' destination is given.
                            iIAnversoRutaEXT = _PictureImaging.CreateGdPictureImageFromFile(sDestino)
                            GuardarCambiosImg(_DocumentoActual.RutaImagenAnverso, iIAnversoRutaEXT, "", SeleccionGuardarComo)
                            _PictureImaging.ReleaseGdPictureImage(iIAnversoRutaEXT)
                        End If
                    End If
                Else
                    GuardarCambiosImg(_DocumentoActual.RutaImagenAnverso, _PtrAnverso, "", SeleccionGuardarComo)
                End If
            End If

            If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) Then
                Dim SeleccionGuardarComo As String = fileInputNamePath & ".rev" & extGuardarComo
                If m_DocumentFormat = DocumentFormat.DocumentFormatPDF Then
                    If extGuardarComo = ".PDF" Then
                        VisorGDPicture2.SaveDocumentToPDF(SeleccionGuardarComo)
                    Else
                        If extGuardarComo = ".JPG" Then
                            VisorGDPicture2.SaveDocumentToJPEG(SeleccionGuardarComo, 100)
                        Else
                            Dim iIAnversoRutaEXT As Integer = 0
                            Dim sDestino As String = System.IO.Path.GetTempPath & "tempReverso.jpg"
                            VisorGDPicture2.SaveDocumentToJPEG(sDestino, 100)
                            iIAnversoRutaEXT = _PictureImaging.CreateGdPictureImageFromFile(sDestino)
                            GuardarCambiosImg(_DocumentoActual.RutaImagenReverso, iIAnversoRutaEXT, "", SeleccionGuardarComo)
                            _PictureImaging.ReleaseGdPictureImage(iIAnversoRutaEXT)
                        End If
                    End If
                Else
                    GuardarCambiosImg(_DocumentoActual.RutaImagenReverso, _PtrReverso, "", SeleccionGuardarComo)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Saves a raster image id in the format chosen by the extension. ext defaults to the extension
    ''' of ruta, and a non-empty sRutaDestino replaces both the path and the extension. An extension
    ''' missing from _dic, such as ".XYZ", shows a message and writes nothing.
    ''' </summary>
    Private Sub GuardarCambiosImg(ByVal ruta As String, ByVal ImagenId As Integer, Optional ByVal ext As String = "", Optional ByVal sRutaDestino As String = "")

        If String.IsNullOrEmpty(ext) Then ext = System.IO.Path.GetExtension(ruta).ToUpper

        ' The compression level is read from the settings on every call, so a changed setting
        ' applies to the next save.
        Dim ImageExt As EnumCompresion = OpcionesFormatoSalida.Default.NivelCompresion

        If Not String.IsNullOrEmpty(sRutaDestino) Then
            ruta = sRutaDestino
            ext = System.IO.Path.GetExtension(ruta).ToUpper
        End If

        If Not _dic.ContainsKey(ext) Then
            MessageBox.Show(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImg_MsgBoxFormatoDeImagen))
            Exit Sub
        End If

        Select Case _dic(ext)
            Case EnumFormatosImagen.BMP
                _PictureImaging.SaveAsBMP(ImagenId, ruta)
            Case EnumFormatosImagen.GIF
                _PictureImaging.SaveAsGIF(ImagenId, ruta)
            Case EnumFormatosImagen.J2K
                _PictureImaging.SaveAsJ2K(ImagenId, ruta)
            Case EnumFormatosImagen.JBIG2
                _PictureImaging.SaveAsJBIG2(ImagenId, ruta)
            Case EnumFormatosImagen.JP2
                _PictureImaging.SaveAsJP2(ImagenId, ruta)
            Case EnumFormatosImagen.JPEG
                ' A NivelCompresion outside these four values writes nothing. No compression uses
                ' the library's default JPEG quality; the more compression, the lower the quality.
                Select Case ImageExt
                    Case EnumCompresion.Nada
                        _PictureImaging.SaveAsJPEG(ImagenId, ruta)
                    Case EnumCompresion.Baja
                        _PictureImaging.SaveAsJPEG(ImagenId, ruta, 90)
                    Case EnumCompresion.Media
                        _PictureImaging.SaveAsJPEG(ImagenId, ruta, 80)
                    Case EnumCompresion.Alta
                        _PictureImaging.SaveAsJPEG(ImagenId, ruta, 30)
                End Select
            Case EnumFormatosImagen.PDF
                ' PDF and PDF/A differ only in the third argument; the remaining arguments are
                ' fixed document metadata.
                _PictureImaging.SaveAsPDF(ImagenId, ruta, False, "Documento Identidad", "", "", "PDF", "Lorvivex.DigiIdentidad")
            Case EnumFormatosImagen.PDFA '//PDF/A
                _PictureImaging.SaveAsPDF(ImagenId, ruta, True, "Documento Identidad", "", "", "PDF", "Lorvivex.DigiIdentidad")
            Case EnumFormatosImagen.PNG '//Portable Network .Graphic
                _PictureImaging.SaveAsPNG(ImagenId, ruta)
            Case EnumFormatosImagen.TIFF
                ' TIFF output keeps the compression the image already has.
                _PictureImaging.SaveAsTIFF(ImagenId, ruta, _PictureImaging.GetTiffCompression(ImagenId))
            Case EnumFormatosImagen.WMF '//Windows Metafile Format
                _PictureImaging.SaveAsWMF(ImagenId, ruta)
            Case Else
                _PictureImaging.SaveAsTIFF(ImagenId, ruta, TiffCompression.TiffCompressionAUTO)

        End Select

    End Sub

    ''' <summary>
    ''' Rotation handler for the front viewer. A PDF front rotates its page and saves the PDF; a
    ''' raster front writes the already rotated image back to its own file in its own format.
    ''' </summary>
    Private Sub GuardarRotacionAnverso(ByVal Rotation As RotateFlipType)

        If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenAnverso) Then
            Dim ExtAnverso As String = System.IO.Path.GetExtension(_DocumentoActual.RutaImagenAnverso).ToUpper
            If m_DocumentFormat = DocumentFormat.DocumentFormatPDF Then
                GuardarCambiosImgPDFRotar(_DocumentoActual.RutaImagenAnverso, True, Rotation)
            Else
                GuardarCambiosImg(_DocumentoActual.RutaImagenAnverso, _PtrAnverso, ExtAnverso)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as the front handler, using the back's path, PDF object and image id.
    ''' </summary>
    Private Sub GuardarRotacionReverso(ByVal Rotation As RotateFlipType)

        If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) Then
            Dim ExtReverso As String = System.IO.Path.GetExtension(_DocumentoActual.RutaImagenReverso).ToUpper
            If m_DocumentFormat = DocumentFormat.DocumentFormatPDF Then
                GuardarCambiosImgPDFRotar(_DocumentoActual.RutaImagenReverso, False, Rotation)
            Else
                GuardarCambiosImg(_DocumentoActual.RutaImagenReverso, _PtrReverso, ExtReverso)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the rotation into degrees, applies it to the front or back PDF object and saves
    ''' incrementally to ruta. Flips and other values show a cancel message and return without
    ''' changing anything. The side's counter moves only after a successful save; a failed save
    ''' shows the library status instead.
    ''' </summary>
    Private Sub GuardarCambiosImgPDFRotar(ByVal ruta As String, ByVal anverso As Boolean, ByVal RotationPDF As RotateFlipType)

        Try

            Dim aangulo As Integer = 0

            Select Case RotationPDF
                Case RotateFlipType.RotateNoneFlipNone
                    aangulo = 0
                Case RotateFlipType.Rotate90FlipNone
                    aangulo = 90
                Case RotateFlipType.Rotate270FlipNone
                    aangulo = 270
                Case RotateFlipType.Rotate180FlipNone
                    aangulo = 180
                Case Else
                    MessageBox.Show(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImgPDFRotar_MsgBoxRotacion),
                                    Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImgPDFRotar_MsgBoxOperacionCancelada),
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Information)
                    aangulo = 0
                    Exit Sub
            End Select

            If anverso Then
                _PictureImagingPdf.RotatePage(aangulo)
                If _PictureImagingPdf.SaveToFileInc(ruta) = GdPictureStatus.OK Then
                    _DocumentoActual.RotacionCaraA = (_DocumentoActual.RotacionCaraA + aangulo) Mod 360

                Else
                    MessageBox.Show(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringNoSeHa) & _PictureImagingPdf.GetStat().ToString(),
                                    Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringOperacionNoCompletada),
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Information)
                End If

            Else
                _PictureImagingPdf2.RotatePage(aangulo)
                If _PictureImagingPdf2.SaveToFileInc(ruta) = GdPictureStatus.OK Then
                    _DocumentoActual.RotacionCaraB = (_DocumentoActual.RotacionCaraB + aangulo) Mod 360
                Else
                    MessageBox.Show(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringNoSeHa) & _PictureImagingPdf2.GetStat().ToString(),
                                    Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringOperacionNoCompletada),
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Information)
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the info shown after a load: paths, pixel size, resolution, size in cm, color scale
    ''' and file weight. Measurements come from the front id, or from the back id when the front is
    ''' 0. The back path is filled only while both viewers are shown, so its weight is reported only
    ''' then.
    ''' </summary>
    Private Function RecopilarInformacionImagen() As VisorImagenesInfo
        Dim VisorImageneInfoModel As New VisorImagenesInfo

        With VisorImageneInfoModel
            ' IIf evaluates both arguments, and its condition here is constant, so the front path
            ' is always set.
            .RutaAnverso = IIf(True, Me._DocumentoActual.RutaImagenAnverso, String.Empty)
            .RutaReverso = IIf(Status = Visor.LosDos, Me._DocumentoActual.RutaImagenReverso, String.Empty)

            Dim ImagenId As Integer = IIf(_PtrAnverso <> 0, _PtrAnverso, _PtrReverso)
            .Alto = _pictureImaging1.GetHeight(ImagenId)
            .Ancho = _pictureImaging1.GetWidth(ImagenId)
            .ResolucionHorizontal = Me._PictureImaging.GetHorizontalResolution(ImagenId)
            .ResolucionVertical = Me._PictureImaging.GetVerticalResolution(ImagenId)
            ' Inches to centimetres, rounded to 2 places: 3.37 in gives 8.5598, stored as 8.56.
            .Anchocm = Math.Round((Me._PictureImaging.GetWidthInches(ImagenId)) * 2.54, 2)
            .Altocm = Math.Round((Me._PictureImaging.GetHeightInches(ImagenId)) * 2.54, 2)

            If Me._PictureImaging.IsBitonal(ImagenId) Then
                .Escala = Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaBitonal)
            ElseIf Me._PictureImaging.IsGrayscale(ImagenId) Then
                .Escala = Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaEscalaGrises)
            Else
                .Escala = Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaColor)
            End If
            '---Solo cogemos los pesos de la lista de inicio
            If _DocumentoActual.NumOrden = 0 Then
                Dim Peso As Long
                If (Not String.IsNullOrEmpty(.RutaAnverso)) AndAlso My.Computer.FileSystem.FileExists(.RutaAnverso) Then
                    Peso = My.Computer.FileSystem.GetFileInfo(.RutaAnverso).Length
                    '---Peso en KB
                    .PesoAnverso = Peso / 1024
                End If

                If (Not String.IsNullOrEmpty(.RutaReverso)) AndAlso My.Computer.FileSystem.FileExists(.RutaReverso) Then
                    Peso = My.Computer.FileSystem.GetFileInfo(.RutaReverso).Length
                    '---Peso en KB
                    .PesoReverso = Peso / 1024
                End If
            End If
        End With

        Return VisorImageneInfoModel

    End Function

    ''' <summary>
    ''' Passes the inch zone and this control's front pixel zone to the area helper bound to the
    ''' front viewer.
    ''' </summary>
    Public Sub InsertarAreaVisor1(pzonaArea As ZonaImagenInches)
        Dim AreasImagen As New AreasImagen_Gestion(VisorGDPicture)
        AreasImagen.InsertarAreaVisor(pzonaArea, ZonaAreaAnversoPixel)
    End Sub

    ''' <summary>
    ''' Same for the back viewer, with the back pixel zone.
    ''' </summary>
    Public Sub InsertarAreaVisor2(pzonaArea As ZonaImagenInches)
        Dim AreasImagen As New AreasImagen_Gestion(VisorGDPicture2)
        AreasImagen.InsertarAreaVisor(pzonaArea, ZonaAreaReversoPixel)
    End Sub

    ''' <summary>
    ''' Copies the front's area into the caller's inch zone and into the stored pixel zone, but only
    ''' when exactly one region exists. With none or several, both zones stay as they were.
    ''' </summary>
    Public Sub Sincronizar_ZonaArea_AreaVisor1(ByRef pzonaArea As ZonaImagenInches)

        If Me.VisorGDPicture.RegionCount = 1 Then
            Dim AreasImagen As New AreasImagen_Gestion(VisorGDPicture)
            AreasImagen.Sincronizar_ZonaArea_AreaVisor(pzonaArea, ZonaAreaAnversoPixel, 1)
        End If

    End Sub

    ''' <summary>
    ''' Pixel-only version for the first region: fills just the given zone. The crop and extraction
    ''' methods rely on it.
    ''' </summary>
    Public Sub Sincronizar_ZonaArea_AreaVisor1Pixel(ByRef pzonaArea As ZonaImagen)

        If Me.VisorGDPicture.RegionCount = 1 Then
            Dim AreasImagen As New AreasImagen_Gestion(VisorGDPicture)
            AreasImagen.Sincronizar_ZonaArea_AreaVisorPixel(pzonaArea, 1)
        End If

    End Sub

    ''' <summary>
    ''' Back-viewer counterpart of the front inch sync, with the same single-region rule.
    ''' </summary>
    Public Sub Sincronizar_ZonaArea_AreaVisor2(ByRef pzonaArea As ZonaImagenInches)

        If Me.VisorGDPicture2.RegionCount = 1 Then
            Dim AreasImagen As New AreasImagen_Gestion(VisorGDPicture2)
            AreasImagen.Sincronizar_ZonaArea_AreaVisor(pzonaArea, ZonaAreaReversoPixel, 1)
        End If

    End Sub

    ''' <summary>
    ''' Back-viewer counterpart of the pixel sync.
    ''' </summary>
    Public Sub Sincronizar_ZonaArea_AreaVisor2Pixel(ByRef pzonaArea As ZonaImagen)

        If Me.VisorGDPicture2.RegionCount = 1 Then
            Dim AreasImagen As New AreasImagen_Gestion(VisorGDPicture2)
            AreasImagen.Sincronizar_ZonaArea_AreaVisorPixel(pzonaArea, 1)
        End If

    End Sub

    ''' <summary>
    ''' Crops each chosen side in place to its single area, with intCaras read as in RotarImagenes.
    ''' The crop is previewed: OK saves over the source file and clears the zones, Cancel reloads
    ''' the whole document from disk. A side needs exactly one region, and if no side had one a
    ''' message says so.
    ''' </summary>
    Public Sub RecortarImagenesDocumento(ByRef ZonaAreaAnverso As ZonaImagenInches, ByRef ZonaAreaReverso As ZonaImagenInches, intCaras As Integer)
        Dim bNohaenviadonada As Boolean = True

        If Not IsNothing(_DocumentoActual) Then
            If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenAnverso) AndAlso intCaras < 2 Then
                If VisorGDPicture.RegionCount = 1 Then 'Si existe área la pasamos a Cortar().

                    bNohaenviadonada = False
                    ' The stored field zone is filled here and cropped from, and is reset after OK
                    ' so the next crop starts empty.
                    Sincronizar_ZonaArea_AreaVisor1Pixel(ZonaAreaAnversoPixel)

                    ' Limpiar el visor y la imagen
                    VisorGDPicture.RemoveAllRegions()
                    VisorGDPicture.CloseDocument()
                    VisorGDPicture.Clear()
                    ' Crop changes the image behind _PtrAnverso itself, so no new id needs
                    ' releasing.
                    _PictureImaging.Crop(_PtrAnverso, ZonaAreaAnversoPixel.Izda, ZonaAreaAnversoPixel.Arriba, ZonaAreaAnversoPixel.Ancho, ZonaAreaAnversoPixel.Alto) 'destino ,x ,y ,ancho, alto
                    VisorGDPicture.DisplayFromGdPictureImage(_PtrAnverso)
                    VisorGDPicture.Redraw()


                    Dim resp As MsgBoxResult = MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxLaImagen), MsgBoxStyle.OkCancel, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxRecorteAnverso))

                    If resp = MsgBoxResult.Ok Then
                        GuardarCambiosImg(_DocumentoActual.RutaImagenAnverso, _PtrAnverso, System.IO.Path.GetExtension(_DocumentoActual.RutaImagenAnverso).ToUpper)
                        ZonaAreaAnverso = Nothing
                        ZonaAreaAnversoPixel = New ZonaImagen
                    Else
                        ' Reloading from the file releases the cropped image and reinserts the
                        ' zones on viewers left without regions.
                        CargarDocumento(_DocumentoActual, ZonaAreaAnverso, ZonaAreaReverso)
                    End If
                End If
            End If

            If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) Then
                If intCaras = 0 OrElse intCaras = 2 Then
                    If VisorGDPicture2.RegionCount = 1 Then ' Si hay área la pasamos a CropSelect().
                        bNohaenviadonada = False
                        Sincronizar_ZonaArea_AreaVisor2Pixel(ZonaAreaReversoPixel)

                        ' Copiar y cortar el documento con el área seleccionada
                        VisorGDPicture2.RemoveAllRegions()
                        VisorGDPicture2.CloseDocument()
                        VisorGDPicture2.Clear()
                        ' Same in-place crop for the back, through the same engine instance.
                        Me._pictureImaging1.Crop(_PtrReverso, ZonaAreaReversoPixel.Izda, ZonaAreaReversoPixel.Arriba, ZonaAreaReversoPixel.Ancho, ZonaAreaReversoPixel.Alto) 'destino ,x ,y ,ancho, alto
                        VisorGDPicture2.DisplayFromGdPictureImage(_PtrReverso)
                        VisorGDPicture2.Redraw()
                        Dim resp As MsgBoxResult = MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxLaImagen2), MsgBoxStyle.OkCancel, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxRecorte))
                        If resp = MsgBoxResult.Ok Then

                            GuardarCambiosImg(_DocumentoActual.RutaImagenReverso, _PtrReverso, System.IO.Path.GetExtension(_DocumentoActual.RutaImagenReverso).ToUpper)
                            ZonaAreaReverso = Nothing
                            ZonaAreaReversoPixel = New ZonaImagen
                        Else

                            CargarDocumento(_DocumentoActual, ZonaAreaAnverso, ZonaAreaReverso)

                        End If

                    End If
                End If
            End If

            ' Shown only when neither side had exactly one area.
            If bNohaenviadonada Then

                MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxNohaSeleccionado), MsgBoxStyle.Information, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxSinArea))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clones the single area of the front, or of the back when the front has none, previews it in
    ''' the photo viewer and on OK saves it as the document's photo. Once the front has an area the
    ''' back is not examined. On OK the old photo id is released and the clone becomes _PtrFoto. On
    ''' Cancel the old photo is shown again and the clone released.
    ''' </summary>
    Public Sub RecortarFotos(ByRef ZonaAreaAnverso As ZonaImagenInches, ByRef ZonaAreaReverso As ZonaImagenInches)
        Dim bNohaenviadonada As Boolean = True

        Try
            If IsNothing(_DocumentoActual) Then Return


            Dim sFotoNombreArchivo As String
            If String.IsNullOrEmpty(_DocumentoActual.RutaImagenFoto) Then
                ' Without a stored photo path, a new one is built beside the front image and the
                ' folder is created: front "C:\scan\0001.tif" gives
                ' "C:\scan\FotoFirma\0001_FOTO.jpg". An existing photo path is reused and
                ' overwritten.
                sFotoNombreArchivo = Path.GetDirectoryName(_DocumentoActual.RutaImagenAnverso) & "\FotoFirma\"

                If Not FileIO.FileSystem.DirectoryExists(sFotoNombreArchivo) Then FileIO.FileSystem.CreateDirectory(sFotoNombreArchivo)

                sFotoNombreArchivo &= System.IO.Path.GetFileNameWithoutExtension(_DocumentoActual.RutaImagenAnverso) & "_FOTO" & ".jpg"
            Else
                sFotoNombreArchivo = _DocumentoActual.RutaImagenFoto
            End If

            If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenAnverso) AndAlso VisorGDPicture.RegionCount = 1 Then

                bNohaenviadonada = False
                'sincronizamos en modo pixel
                Dim ZonaAreaAnversoPixel As New ZonaImagen 'Estructura para almacenar zonas a recortar
                ' This local zone hides the field of the same name, so extracting a photo leaves
                ' the stored front crop zone unchanged.
                Sincronizar_ZonaArea_AreaVisor1Pixel(ZonaAreaAnversoPixel)

                'Copiar y cortar el documento con el área seleccionada
                Dim iAnversoFoto As Integer = _PictureImaging.CreateClonedGdPictureImageArea(_PtrAnverso, ZonaAreaAnversoPixel.Izda, ZonaAreaAnversoPixel.Arriba, ZonaAreaAnversoPixel.Ancho, ZonaAreaAnversoPixel.Alto)
                VisorGDPictureFoto.DisplayFromGdPictureImage(iAnversoFoto)
                VisorGDPictureFoto.Redraw()

                Dim resp As MsgBoxResult = MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen), MsgBoxStyle.OkCancel, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorteFoto))

                If resp = MsgBoxResult.Ok Then
                    _PictureImaging.SaveAsJPEG(iAnversoFoto, sFotoNombreArchivo)
                    _PictureImaging.ReleaseGdPictureImage(_PtrFoto)
                    _PtrFoto = iAnversoFoto
                    ' Storing the path makes the next load show this photo and lets later
                    ' extractions overwrite the same file.
                    _DocumentoActual.RutaImagenFoto = sFotoNombreArchivo
                    MostrandoFotoYFirma = True
                    MostrarFotos(True, False)
                Else
                    VisorGDPictureFoto.DisplayFromGdPictureImage(_PtrFoto)
                    VisorGDPictureFoto.Redraw()
                    _PictureImaging.ReleaseGdPictureImage(iAnversoFoto)
                End If

                Return


            Else
                If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) AndAlso VisorGDPicture2.RegionCount = 1 Then
                    bNohaenviadonada = False

                    Dim ZonaAreaReversoPixel As New ZonaImagen
                    Sincronizar_ZonaArea_AreaVisor2Pixel(ZonaAreaReversoPixel)

                    Dim iReversoFoto As Integer = _PictureImaging.CreateClonedGdPictureImageArea(_PtrReverso, ZonaAreaReversoPixel.Izda, ZonaAreaReversoPixel.Arriba, ZonaAreaReversoPixel.Ancho, ZonaAreaReversoPixel.Alto)
                    VisorGDPictureFoto.DisplayFromGdPictureImage(iReversoFoto)
                    VisorGDPictureFoto.Redraw()

                    Dim resp As MsgBoxResult = MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen), MsgBoxStyle.OkCancel, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorte))
                    If resp = MsgBoxResult.Ok Then
                        _pictureImaging1.SaveAsJPEG(iReversoFoto, sFotoNombreArchivo)
                        _PictureImaging.ReleaseGdPictureImage(_PtrFoto)
                        _PtrFoto = iReversoFoto
                        _DocumentoActual.RutaImagenFoto = sFotoNombreArchivo
                        MostrandoFotoYFirma = True
                        MostrarFotos(True, False)
                    Else
                        VisorGDPictureFoto.DisplayFromGdPictureImage(_PtrFoto)
                        VisorGDPictureFoto.Redraw()
                        _PictureImaging.ReleaseGdPictureImage(iReversoFoto)
                    End If

                End If
            End If

            If bNohaenviadonada Then
                MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxNoHaSeleccionado), MsgBoxStyle.Information, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxSinArea))
            End If


        Catch ex As Exception
            MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxCatchError) & ex.Message & ".  " & ex.Message, MsgBoxStyle.Exclamation, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxErrorAlRecortar))
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as RecortarFotos, but for the signature viewer and _PtrFirma, with "_FIRMA" in a
    ''' newly built file name.
    ''' </summary>
    Public Sub RecortarFirmas(ByRef ZonaAreaAnverso As ZonaImagenInches, ByRef ZonaAreaReverso As ZonaImagenInches)
        Dim bNohaenviadonada As Boolean = True

        Try
            If IsNothing(_DocumentoActual) Then Return

            Dim sFirmaNombreArchivo As String
            If String.IsNullOrEmpty(_DocumentoActual.RutaImagenFirma) Then
                sFirmaNombreArchivo = Path.GetDirectoryName(_DocumentoActual.RutaImagenAnverso) & "\FotoFirma\"
                If Not FileIO.FileSystem.DirectoryExists(sFirmaNombreArchivo) Then FileIO.FileSystem.CreateDirectory(sFirmaNombreArchivo)

                sFirmaNombreArchivo &= System.IO.Path.GetFileNameWithoutExtension(_DocumentoActual.RutaImagenAnverso) & "_FIRMA" & ".jpg"
            Else
                sFirmaNombreArchivo = _DocumentoActual.RutaImagenFirma
            End If

            If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenAnverso) AndAlso VisorGDPicture.RegionCount = 1 Then
                bNohaenviadonada = False

                Dim ZonaAreaAnversoPixel As New ZonaImagen
                Me.Sincronizar_ZonaArea_AreaVisor1Pixel(ZonaAreaAnversoPixel)

                Dim iAnversoFirma As Integer = _PictureImaging.CreateClonedGdPictureImageArea(_PtrAnverso, ZonaAreaAnversoPixel.Izda, ZonaAreaAnversoPixel.Arriba, ZonaAreaAnversoPixel.Ancho, ZonaAreaAnversoPixel.Alto)

                VisorGDPictureFirma.DisplayFromGdPictureImage(iAnversoFirma)
                VisorGDPictureFirma.Redraw()

                Dim resp As MsgBoxResult = MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImegen), MsgBoxStyle.OkCancel, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorteFirma))
                If resp = MsgBoxResult.Ok Then
                    _PictureImaging.SaveAsJPEG(iAnversoFirma, sFirmaNombreArchivo)
                    _PictureImaging.ReleaseGdPictureImage(_PtrFirma)
                    _PtrFirma = iAnversoFirma
                    ' Storing the path makes the next load show this signature and lets later
                    ' extractions reuse the file.
                    _DocumentoActual.RutaImagenFirma = sFirmaNombreArchivo
                    MostrandoFotoYFirma = True
                    MostrarFotos(True, False)
                Else
                    VisorGDPictureFirma.DisplayFromGdPictureImage(_PtrFirma)
                    VisorGDPictureFirma.Redraw()
                    _PictureImaging.ReleaseGdPictureImage(iAnversoFirma)
                End If

                Return

            Else
                If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) AndAlso VisorGDPicture2.RegionCount = 1 Then
                    bNohaenviadonada = False

                    Dim ZonaAreaReversoPixel As New ZonaImagen
                    Me.Sincronizar_ZonaArea_AreaVisor2Pixel(ZonaAreaReversoPixel)
                    Dim iReversoFirma As Integer = _PictureImaging.CreateClonedGdPictureImageArea(_PtrReverso, ZonaAreaReversoPixel.Izda, ZonaAreaReversoPixel.Arriba, ZonaAreaReversoPixel.Ancho, ZonaAreaReversoPixel.Alto)


                    VisorGDPictureFirma.DisplayFromGdPictureImage(iReversoFirma)
                    VisorGDPictureFirma.Redraw()

                    Dim resp As MsgBoxResult = MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxLaImagen), MsgBoxStyle.OkCancel, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxRecorteDeFirma))
                    If resp = MsgBoxResult.Ok Then

                        Me._pictureImaging1.SaveAsJPEG(iReversoFirma, sFirmaNombreArchivo)

                        _PictureImaging.ReleaseGdPictureImage(_PtrFirma)
                        _PtrFirma = iReversoFirma
                        _DocumentoActual.RutaImagenFirma = sFirmaNombreArchivo
                        MostrandoFotoYFirma = True
                        MostrarFotos(True, False)
                    Else

                        'Restauramos la firma ya cargada en el visorFirma
                        Me.VisorGDPictureFirma.DisplayFromGdPictureImage(_PtrFirma)
                        Me.VisorGDPictureFirma.Redraw()
                        _PictureImaging.ReleaseGdPictureImage(iReversoFirma)
                    End If

                End If
            End If

            If bNohaenviadonada Then
                MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxNoHaSeleccionado), MsgBoxStyle.Information, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxSinAreaSeleccionada))
            End If


        Catch ex As Exception
            MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxError) & ex.Message & ".  " & ex.Message, MsgBoxStyle.Exclamation, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxErrorAlRecortar))
        End Try

    End Sub

    ''' <summary>
    ''' Exports each area drawn on the front and back as a separate cropped JPEG in the
    ''' unprocessed-images folder. When both sides exist they must have the same number of areas,
    ''' and the front needs at least one; otherwise a message is shown and False returned. Each area
    ''' is cropped by corner detection, falling back to white-border cropping on a fresh clone, and
    ''' an area neither method handles is skipped. Regions are then removed and True returned.
    ''' </summary>
    Public Function ObtenerDocumentosAreas() As Boolean

        Dim blnResultado As Boolean = False

        If IsNothing(_DocumentoActual) Then Return blnResultado

        If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenAnverso) AndAlso Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) AndAlso VisorGDPicture.RegionCount <> VisorGDPicture2.RegionCount Then
            MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxDebeTener), MsgBoxStyle.Information, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorNumeroAreas))
            Return blnResultado
        End If

        If VisorGDPicture.RegionCount = 0 Then
            MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorNoHa), MsgBoxStyle.Information, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorSinArea))
            Return blnResultado
        End If

        ' An empty folder path ends the export with False before anything is written.
        Dim ruta As String = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(True)

        'Comprobamos que la ruta de la carpeta no esta vacia, y si hubiese problema al obtener la carpeta salimos
        If String.IsNullOrEmpty(ruta) Then Return blnResultado

        Dim numExito As Integer
        Dim sFoliaDestino As String = ""


        Dim ciDatosCrop As New Lorvivex.DigiIdentidad.Core.ntnRecortarImagen

        If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenAnverso) Then

            Dim ObjAnversoSel As New AreasImagen_Gestion(VisorGDPicture)
            Dim AnversoSel As New ZonaImagen


            sFoliaDestino = ruta

            ' Files are named after the front image inside that folder, and the back's files share
            ' the same base.
            sFoliaDestino = System.IO.Path.Combine(sFoliaDestino, System.IO.Path.GetFileNameWithoutExtension(_DocumentoActual.RutaImagenAnverso))


            For index As Integer = 1 To ObjAnversoSel.NumTotalAreas
                ObjAnversoSel.Sincronizar_ZonaArea_AreaVisorPixel(AnversoSel, index)

                numExito = _PictureImaging.CreateClonedGdPictureImageArea(_PtrAnverso, AnversoSel.Izda, AnversoSel.Arriba, AnversoSel.Ancho, AnversoSel.Alto)

                ciDatosCrop._ImageId = numExito
                ' The first image produced by corner detection is the one saved.
                If ciDatosCrop.RecortarMultiDocumento_HallandoEsquinas(True, True).Codigo = EResultado.OK AndAlso Not ciDatosCrop.ArrayImagenes Is Nothing Then
                    numExito = ciDatosCrop.ArrayImagenes(0)
                    ' Multiplication binds first, so index + 1 * index is 2 * index: front areas
                    ' 1, 2, 3 become "_2", "_4", "_6". The back's 2 * index + 1 gives "_3", "_5",
                    ' "_7", keeping the two sides interleaved.
                    _PictureImaging.SaveAsJPEG(numExito, sFoliaDestino & "_" & (index + 1 * index).ToString.Trim & ".jpg")
                Else
                    '---Si no pudimos recortar probamos con el método de recorte de bordes
                    _PictureImaging.ReleaseGdPictureImage(numExito)
                    ' The fallback starts from a fresh clone because the failed attempt's id was
                    ' released.
                    numExito = _PictureImaging.CreateClonedGdPictureImageArea(_PtrAnverso, AnversoSel.Izda, AnversoSel.Arriba, AnversoSel.Ancho, AnversoSel.Alto)
                    ciDatosCrop._ImageId = numExito
                    ciDatosCrop.CaraB = False
                    If ciDatosCrop.RecortarCropBorderBlanco() Then
                        numExito = ciDatosCrop._ImageId


                        _PictureImaging.SaveAsJPEG(numExito, sFoliaDestino & "_" & (index + 1 * index).ToString.Trim & ".jpg")
                    End If
                End If

                ' Releases whichever id the save used before moving to the next area.
                _PictureImaging.ReleaseGdPictureImage(numExito)

                AnversoSel = New ZonaImagen
            Next
            ' Areas are cleared once exported, so a repeat call needs new areas.
            VisorGDPicture.RemoveAllRegions()
        End If
        If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) Then

            Dim ObjReversoSel As New AreasImagen_Gestion(VisorGDPicture2)
            Dim ReversoSel As New ZonaImagen

            Dim TotalAreas As Integer = ObjReversoSel.NumTotalAreas
            For index As Integer = 1 To TotalAreas
                ObjReversoSel.Sincronizar_ZonaArea_AreaVisorPixel(ReversoSel, index)

                numExito = _pictureImaging1.CreateClonedGdPictureImageArea(_PtrReverso, ReversoSel.Izda, ReversoSel.Arriba, ReversoSel.Ancho, ReversoSel.Alto)
                ' The back loop creates a new cropper per area, while the front loop reuses one.
                ciDatosCrop = New Lorvivex.DigiIdentidad.Core.ntnRecortarImagen
                ciDatosCrop._ImageId = numExito
                ciDatosCrop.CaraB = False
                If ciDatosCrop.RecortarMultiDocumento_HallandoEsquinas(True, True).Codigo = EResultado.OK AndAlso Not ciDatosCrop.ArrayImagenes Is Nothing Then
                    numExito = ciDatosCrop.ArrayImagenes(0)
                    _pictureImaging1.SaveAsJPEG(numExito, sFoliaDestino & "_" & (index + 1 * index + 1).ToString.Trim & ".jpg")
                Else
                    '---Si no pudimos recortar probamos con el método de recorte de bordes
                    _pictureImaging1.ReleaseGdPictureImage(numExito)
                    numExito = _pictureImaging1.CreateClonedGdPictureImageArea(_PtrReverso, ReversoSel.Izda, ReversoSel.Arriba, ReversoSel.Ancho, ReversoSel.Alto)
                    ciDatosCrop._ImageId = numExito
                    If ciDatosCrop.RecortarCropBorderBlanco() Then
                        numExito = ciDatosCrop._ImageId
                        _pictureImaging1.SaveAsJPEG(numExito, sFoliaDestino & "_" & (index + 1 * index + 1).ToString.Trim & ".jpg")
                    End If

                End If

                _pictureImaging1.ReleaseGdPictureImage(numExito)

                ReversoSel = New ZonaImagen
            Next

            VisorGDPicture2.RemoveAllRegions()

        End If

        ' True means the loops ran, even if some areas could not be cropped or saved.
        blnResultado = True
        Return blnResultado


    End Function

    ''' <summary>
    ''' Detects the rectangles that enclose content on each side's image and adds them as areas on
    ''' that side's viewer. If detection fails on a side, its result text and code are shown and
    ''' False returned. When only the back fails, the front's areas stay inserted.
    ''' </summary>
    Public Function InsertarAreasAutomatico() As Boolean

        Dim blnResultado As Boolean = False

        If IsNothing(_DocumentoActual) Then Return blnResultado
        Dim ciDatosCrop As New Lorvivex.DigiIdentidad.Core.ntnRecortarImagen
        Dim ResultadoCrop As Resultado

        If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenAnverso) Then

            Dim AnverSel As New AreasImagen_Gestion(VisorGDPicture)
            ciDatosCrop._ImageId = _PtrAnverso
            ' The helper's rectangle list is handed to the cropper to fill, and a Nothing list
            ' counts as a failure.
            ResultadoCrop = ciDatosCrop.ObtenerRectangulosContenedores(AnverSel.ListaRectangulosContenedores)
            If Not ResultadoCrop.Codigo = EResultado.OK OrElse IsNothing(AnverSel.ListaRectangulosContenedores) Then

                MsgBox(ResultadoCrop.Texto & vbCr & ResultadoCrop.Codigo.ToString, MsgBoxStyle.Information, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_InsertarAreasAutomatico_MsgBoxErrorNoSePuede))
                Return blnResultado

            End If

            ' Areas are added only after detection succeeded for this side.
            AnverSel.InsertarAreasVisor_Rectangulos()

        End If

        If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) Then


            Dim ReversSel As New AreasImagen_Gestion(VisorGDPicture2)
            ciDatosCrop = New Lorvivex.DigiIdentidad.Core.ntnRecortarImagen
            ciDatosCrop._ImageId = _PtrReverso
            ResultadoCrop = ciDatosCrop.ObtenerRectangulosContenedores(ReversSel.ListaRectangulosContenedores)

            If Not ResultadoCrop.Codigo = EResultado.OK OrElse IsNothing(ReversSel.ListaRectangulosContenedores) Then

                MsgBox(ResultadoCrop.Texto & vbCrLf & ResultadoCrop.Codigo.ToString, MsgBoxStyle.Information, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_InsertarAreasAutomatico_MsgBoxErrorNoSePuede))
                Return blnResultado

            End If

            ReversSel.InsertarAreasVisor_Rectangulos()
        End If

        blnResultado = True
        Return blnResultado

    End Function
    ''' <summary>
    ''' Removes the area currently selected in the front viewer.
    ''' </summary>
    Public Sub BorrarAreaSeleccionadaAnverso()
        Dim Area As New AreasImagen_Gestion(VisorGDPicture)
        Area.Eliminar_Area_Seleccionada()

    End Sub
    ''' <summary>
    ''' Removes the area currently selected in the back viewer.
    ''' </summary>
    Public Sub BorrarAreaSeleccionadaReverso()
        Dim Area As New AreasImagen_Gestion(VisorGDPicture2)
        Area.Eliminar_Area_Seleccionada()

    End Sub

    ''' <summary>
    ''' Auto-deskews the chosen sides in place (intCaras as in RotarImagenes) and asks whether to
    ''' keep the result. OK saves over the source file and drops the backup clone. Cancel makes the
    ''' backup the side's id, shows it and releases the deskewed image.
    ''' </summary>
    Public Sub EnderezarImagenes(intCaras As Integer)

        If Not IsNothing(_DocumentoActual) Then


            If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenAnverso) AndAlso intCaras < 2 Then

                'hacemos una copia de la imagen por si no le gusta el deskew se la pongo de vuelta en el PictureBox para reemplazar la imagen
                Dim iAnversRotada As Integer = _PictureImaging.CreateClonedGdPictureImageI(_PtrAnverso)

                ' Deskew edits the displayed id directly, so a redraw is enough to preview it.
                Me._PictureImaging.AutoDeskew(_PtrAnverso)
                VisorGDPicture.Redraw()
                Dim resp As MsgBoxResult = MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorLaImagen), MsgBoxStyle.OkCancel, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorEnderezar))
                If resp = MsgBoxResult.Ok Then

                    GuardarCambiosImg(_DocumentoActual.RutaImagenAnverso, _PtrAnverso, System.IO.Path.GetExtension(_DocumentoActual.RutaImagenAnverso).ToUpper)
                    _PictureImaging.ReleaseGdPictureImage(iAnversRotada)

                Else
                    ' The viewer is switched to the backup before the deskewed id is released, so
                    ' it is not left showing a released image.
                    Dim oldPointer As Integer = _PtrAnverso
                    _PtrAnverso = iAnversRotada
                    VisorGDPicture.DisplayFromGdPictureImage(_PtrAnverso)
                    VisorGDPicture.Redraw()
                    _PictureImaging.ReleaseGdPictureImage(oldPointer)
                End If

            End If

            If Not String.IsNullOrEmpty(_DocumentoActual.RutaImagenReverso) Then


                If intCaras = 0 OrElse intCaras = 2 Then

                    ' Same backup-then-deskew sequence for the back, in the same engine instance.
                    Dim iReversoRotada As Integer = _PictureImaging.CreateClonedGdPictureImageI(_PtrReverso)
                    Me._pictureImaging1.AutoDeskew(_PtrReverso)
                    VisorGDPicture2.Redraw()

                    Dim resp As MsgBoxResult = MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorLaImagen2), MsgBoxStyle.OkCancel, Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(ResourceKeys.UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorEnderezar))
                    If resp = MsgBoxResult.Ok Then
                        GuardarCambiosImg(_DocumentoActual.RutaImagenReverso, _PtrReverso, System.IO.Path.GetExtension(_DocumentoActual.RutaImagenReverso).ToUpper)
                        _PictureImaging.ReleaseGdPictureImage(iReversoRotada)

                    Else

                        Dim oldPointer As Integer = _PtrReverso
                        _PtrReverso = iReversoRotada
                        VisorGDPicture2.DisplayFromGdPictureImage(_PtrReverso)
                        VisorGDPicture2.Redraw()
                        _PictureImaging.ReleaseGdPictureImage(oldPointer)

                    End If

                End If

            End If

        End If

    End Sub


End Class
