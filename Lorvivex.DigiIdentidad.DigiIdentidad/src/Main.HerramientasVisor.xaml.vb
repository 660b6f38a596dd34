' Handles image files that appear in a watched input folder and drives the ribbon tools for the
' two GdPicture viewers inside VisorDNI. A new file is filtered by extension, waited on until it
' is unlocked, moved into directoriowather and then passed to ProcesarCarpetaSolo.
' NumArchEscuchados and the bEstoyProcesando/bMensajeCompletado flags, which the rest of Main also
' uses, decide whether a file is processed at once or held until its pair arrives. Ribbon toggles
' and the viewers' context menus keep both viewers in the same mouse mode. Rectangles drawn on
' either viewer become inch zones in ZonaAreaAnverso and ZonaAreaReverso, which the crop buttons
' then pass to VisorDNI.
Imports System
Imports System.IO
Imports System.Windows
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Controls
Imports System.Drawing
Imports System.Windows.Input
Imports Microsoft.Windows.Controls.Ribbon
Imports System.Windows.Controls.Primitives
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization

Imports GdPicture9
Imports Microsoft.Win32


Partial Public Class Main
    Inherits RibbonWindow

#Region " Eventos Carpeta de Input(watcher) "
    ''' <summary>
    ''' Chooses one of three paths. While bEstoyProcesandoDesdeEscaner is set, the file is only
    ''' counted. In one-sided mode every file is moved and processed at once. Otherwise
    ''' NumArchEscuchados pairs files: for example, A.jpg arrives at count 0, is moved, and the
    ''' count becomes 1; if A is not a passport it waits. B.jpg then arrives at count 1, the count
    ''' is reset to 0, and the folder is processed with both files.
    ''' </summary>
    Private Sub watcher_FileCreated(ByVal e As System.IO.FileSystemEventArgs)
        Dim esPasaporte As Boolean
        Dim extension As String = ""
        Try
            If IsNothing(e) Then Exit Sub
            'Si encuentra el archivo lo machaca.
            Dim fullPathFicheroDestino As String = IO.Path.Combine(directoriowather, IO.Path.GetFileName(e.FullPath))

            ' The upper-cased extension must match one whole entry of this list.
            extension = IO.Path.GetExtension(e.FullPath).ToUpper()
            ' Wrapping the extension in commas stops partial matches. ".jpeg" becomes ",.JPEG,"
            ' and is found, but ".PN" becomes ",.PN," and a file with no extension becomes ",,",
            ' and neither is in the list.
            If Not ",.JPG,.JPEG,.TIF,.TIFF,.PNG,".Contains("," & extension & ",") Then Exit Sub

            ' During scanner processing the file is left where it is, and only the counter moves.
            If Not bEstoyProcesandoDesdeEscaner Then
                If OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
                    If Not (IO.Directory.Exists(directoriowather)) Then IO.Directory.CreateDirectory(directoriowather)
                    ' Polls every 500 ms with no upper bound. The loop ends only when IsFileLocked
                    ' reports the file as free.
                    Do While IsFileLocked(e.FullPath)
                        Thread.Sleep(500)
                    Loop

                    'Si encuentra el archivo lo machaca.
                    If IO.File.Exists(fullPathFicheroDestino) Then Kill(fullPathFicheroDestino)
                    IO.File.Move(e.FullPath, fullPathFicheroDestino)

                    ' Counter and flags are reset before ProcesarCarpetaSolo is called, the same
                    ' way as in the other branches that process the folder.
                    NumArchEscuchados = 0
                    bEstoyProcesandoDesdeCarpeta = True
                    bMensajeCompletado = False
                    ProcesarCarpetaSolo(directoriowather)

                Else

                    ' Count 0 means this file is the first of a possible pair.
                    If NumArchEscuchados = 0 Then
                        If Not (IO.Directory.Exists(directoriowather)) Then IO.Directory.CreateDirectory(directoriowather)
                        ' The count goes up before the existence check. If the file has already
                        ' gone, the count stays at 1 and the next file is treated as the second of
                        ' the pair.
                        NumArchEscuchados += 1
                        If IO.File.Exists(e.FullPath) Then
                            Do While IsFileLocked(e.FullPath)
                                Thread.Sleep(500)
                            Loop

                            Try
                                'Si encuentra el archivo lo machaca.
                                If IO.File.Exists(fullPathFicheroDestino) Then Kill(fullPathFicheroDestino)
                                IO.File.Move(e.FullPath, fullPathFicheroDestino)

                                ' In acknowledgement mode the file is moved but not checked, so
                                ' the count stays at 1 and the next file triggers processing.
                                If ModoAcuseRecibo() Then Return
                                ' esPasaporte is passed to SonPasaportes to be filled in. If the
                                ' result is not Correcto, or the file is not a passport, the count
                                ' stays at 1 and the method waits for a second file.
                                Dim Resul As Resultado = SonPasaportes(fullPathFicheroDestino, esPasaporte)
                                If Resul.Codigo = EResultado.Correcto Then
                                    If esPasaporte Then
                                        'Se ha eliminado el archivo si hubiera. 
                                        bMensajeCompletado = False
                                        bEstoyProcesandoDesdeCarpeta = True
                                        ' A passport is processed on its own, so the count returns
                                        ' to 0 and the next file starts a new pair.
                                        NumArchEscuchados = 0
                                        ProcesarCarpetaSolo(directoriowather)
                                    End If
                                End If
                            Catch ex As Exception
                                ' Any failure while moving or checking the file ends up here.
                                ' NumArchEscuchados keeps the value 1 that it was given above.
                                MessageBox.Show("No se ha podido mover el archivo:" & fullPathFicheroDestino, "Error del sistema de archivos", MessageBoxButton.OK, MessageBoxImage.Information)
                            End Try
                        End If
                    Else
                        ' Second file of a pair. The count is reset first, and the folder is
                        ' processed even if the file had already vanished.
                        NumArchEscuchados = 0
                        If Not (IO.Directory.Exists(directoriowather)) Then IO.Directory.CreateDirectory(directoriowather)
                        If IO.File.Exists(e.FullPath) Then
                            Do While IsFileLocked(e.FullPath)
                                Thread.Sleep(500)
                            Loop
                            If IO.File.Exists(fullPathFicheroDestino) Then Kill(fullPathFicheroDestino)
                            IO.File.Move(e.FullPath, fullPathFicheroDestino)
                        End If
                        bMensajeCompletado = False
                        bEstoyProcesandoDesdeCarpeta = True
                        ProcesarCarpetaSolo(directoriowather)

                    End If
                End If
            Else
                ' Only the count moves here, so scanner processing is not interrupted by folder
                ' events.
                NumArchEscuchados += 1
            End If

        Catch ex As Exception
            ' Catches failures outside the inner Try, such as a failed directory creation or a
            ' failed Move in the one-sided or second-file branches.
            MessageBox.Show(ex.Message)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Each large image is set before its ToolTipImageSource is copied from it. If the order were
    ''' reversed, the tooltip would pick up the previous image.
    ''' </summary>
    Private Sub LookAndFeel()
        imgRapidoProcesarDesdeEscaner.Source = FactoriaImagenCorporativa.GetImgRapidoProcesarDesdeEscaner
        btnObtenerDesdeEscaner.LargeImageSource = FactoriaImagenCorporativa.GetImgRapidoProcesarDesdeEscaner
        btnObtenerDesdeEscaner.SmallImageSource = FactoriaImagenCorporativa.GetImgRapidoProcesarDesdeEscaner
        imgRapidoDigitalizarSinProcesar.Source = FactoriaImagenCorporativa.getimgRapidoDigitalizarSinProcesar
        btnDigitalizarDoc.LargeImageSource = FactoriaImagenCorporativa.getimgRapidoDigitalizarSinProcesar
        btnDigitalizarDoc.SmallImageSource = FactoriaImagenCorporativa.getimgRapidoDigitalizarSinProcesar

        btnObtenerDesdeEscaner.ToolTipFooterImageSource = FactoriaImagenCorporativa.GetbtnObtenerDesdeEscaner
        btnObtenerDesdeEscaner.ToolTipImageSource = btnObtenerDesdeEscaner.LargeImageSource

        btnDigitalizarDoc.ToolTipFooterImageSource = FactoriaImagenCorporativa.getbtnDigitalizarDoc
        btnDigitalizarDoc.ToolTipImageSource = btnDigitalizarDoc.LargeImageSource

    End Sub

    ''' <summary>
    ''' Only collapses or disables controls. Nothing here makes a control visible again.
    ''' </summary>
    Private Sub InicializacionVisibilidadBotones()
        If OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
            BtnVerReverso.Visibility = Windows.Visibility.Collapsed
            BtnRotateReverso.Visibility = Windows.Visibility.Collapsed
            BtnRotateAmbasCarasSplit2.Visibility = Windows.Visibility.Collapsed
            BtnCropREverso.Visibility = Windows.Visibility.Collapsed
            BtnCropAmbas.Visibility = Windows.Visibility.Collapsed
            BtnEliminarAreas_Reverso.Visibility = Windows.Visibility.Collapsed
        End If

        ' With the non-short-circuit And, both options are read, and the branch runs only when
        ' neither photo nor signature is requested.
        If Not OpcionesFormatoSalida.Default.ObtenerFoto And Not OpcionesFormatoSalida.Default.ObtenerFirma Then
            BtnVerFotoYFirma.IsChecked = False
            BtnVerFotoYFirma.IsEnabled = False
            ' The two-faces button is hidden only when one-sided scanning and front-only display
            ' are both set, on top of the condition above.
            If OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
                If OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloAnverso Then
                    BtnVerDosCaras.Visibility = Windows.Visibility.Collapsed
                End If
            End If
        End If

        If Not OpcionesFormatoSalida.Default.ObtenerFoto Then BtnCropFoto.Visibility = Windows.Visibility.Collapsed
        If Not OpcionesFormatoSalida.Default.ObtenerFirma Then BtnCropFirma.Visibility = Windows.Visibility.Collapsed

    End Sub

    ''' <summary>
    ''' Both viewers' context menus go to the same handler, so a choice made on either viewer
    ''' applies to both.
    ''' </summary>
    Private Sub establecerMetodoDeSincronizacionHerramientasConGDViewers()
        AddHandler VisorDNI.VisorGDPicture.ClickMenu, AddressOf Sincronizar
        AddHandler VisorDNI.VisorGDPicture2.ClickMenu, AddressOf Sincronizar
    End Sub

    ''' <summary>
    ''' Detaches itself from both viewers while it changes modes and ribbon toggles, then reattaches
    ''' at the end. While it is detached, a ClickMenu from either viewer does not reach this method.
    ''' </summary>
    Private Sub Sincronizar(ByVal MenuItem As Integer)
        RemoveHandler VisorDNI.VisorGDPicture.ClickMenu, AddressOf Sincronizar
        RemoveHandler VisorDNI.VisorGDPicture2.ClickMenu, AddressOf Sincronizar

        ' Maps menu codes to modes: 29 is navigate, 30 is rectangle drag, 28 is no action and 31
        ' is crop zoom. Every mode except rectangle drag also clears the current rectangle. Any
        ' other code changes nothing.
        If MenuItem = 29 Then
            VisorDNI.VisorGDPicture.MouseMode = GdPicture9.ViewerMouseMode.ModeNavigate
            VisorDNI.VisorGDPicture2.MouseMode = GdPicture9.ViewerMouseMode.ModeNavigate
            PunteroArrastre.IsChecked = True
            VisorDNI.VisorGDPicture.ClearRect()
            VisorDNI.VisorGDPicture2.ClearRect()
        ElseIf MenuItem = 30 Then
            VisorDNI.VisorGDPicture.MouseMode = GdPicture9.ViewerMouseMode.ModeDragRectangle
            VisorDNI.VisorGDPicture2.MouseMode = GdPicture9.ViewerMouseMode.ModeDragRectangle
            Selection.IsChecked = True
        ElseIf MenuItem = 28 Then
            VisorDNI.VisorGDPicture.MouseMode = GdPicture9.ViewerMouseMode.ModeNothing
            VisorDNI.VisorGDPicture2.MouseMode = GdPicture9.ViewerMouseMode.ModeNothing
            PunteroNada.IsChecked = True
            VisorDNI.VisorGDPicture.ClearRect()
            VisorDNI.VisorGDPicture2.ClearRect()
        ElseIf MenuItem = 31 Then
            VisorDNI.VisorGDPicture.MouseMode = GdPicture9.ViewerMouseMode.ModeCropZoom
            VisorDNI.VisorGDPicture2.MouseMode = GdPicture9.ViewerMouseMode.ModeCropZoom
            AreaZoom.IsChecked = True
            VisorDNI.VisorGDPicture.ClearRect()
            VisorDNI.VisorGDPicture2.ClearRect()
        End If

        AddHandler VisorDNI.VisorGDPicture.ClickMenu, AddressOf Sincronizar
        AddHandler VisorDNI.VisorGDPicture2.ClickMenu, AddressOf Sincronizar
    End Sub

    ''' <summary>
    ''' sender is read late-bound through its Name, so the sender must expose Name. The four names
    ''' match the ribbon toggles that Sincronizar checks. An unknown name, or a missing VisorDNI,
    ''' leaves the modes unchanged.
    ''' </summary>
    Public Sub drawingModeChanged(sender As Object, e As EventArgs)
        If Not IsNothing(VisorDNI) Then
            Select Case sender.Name.ToString()
                Case "PunteroNada"
                    VisorDNI.VisorGDPicture.MouseMode = GdPicture9.ViewerMouseMode.ModeNothing
                    VisorDNI.VisorGDPicture2.MouseMode = GdPicture9.ViewerMouseMode.ModeNothing
                    VisorDNI.VisorGDPicture.ClearRect()
                    VisorDNI.VisorGDPicture2.ClearRect()

                Case "PunteroArrastre"
                    VisorDNI.VisorGDPicture.MouseMode = GdPicture9.ViewerMouseMode.ModeNavigate
                    VisorDNI.VisorGDPicture2.MouseMode = GdPicture9.ViewerMouseMode.ModeNavigate
                    VisorDNI.VisorGDPicture.ClearRect()
                    VisorDNI.VisorGDPicture2.ClearRect()
                ' Selection keeps the current rectangle; every other mode clears it.
                Case "Selection"
                    VisorDNI.VisorGDPicture.MouseMode = GdPicture9.ViewerMouseMode.ModeDragRectangle
                    VisorDNI.VisorGDPicture2.MouseMode = GdPicture9.ViewerMouseMode.ModeDragRectangle

                Case "AreaZoom"
                    VisorDNI.VisorGDPicture.MouseMode = GdPicture9.ViewerMouseMode.ModeCropZoom
                    VisorDNI.VisorGDPicture2.MouseMode = GdPicture9.ViewerMouseMode.ModeCropZoom
                    VisorDNI.VisorGDPicture.ClearRect()
                    VisorDNI.VisorGDPicture2.ClearRect()


            End Select
        End If


    End Sub

    ''' <summary>
    ''' Without this subscription, rectangles drawn on the first viewer would never become areas.
    ''' </summary>
    Private Sub EstablecerEventoRectanguloConGDViewersAnverso()
        AddHandler VisorDNI.VisorGDPicture.MouseUp, AddressOf DibujarRectangulo
    End Sub

    ''' <summary>
    ''' Runs on each mouse-up but acts only when a rectangle exists. In single-document mode the
    ''' previous areas are removed, so only one area exists at a time. The rectangle is read in
    ''' document inches into a new ZonaImagenInches, cleared from the viewer and then added as a
    ''' region.
    ''' </summary>
    Private Sub DibujarRectangulo(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        RemoveHandler VisorDNI.VisorGDPicture.MouseUp, AddressOf DibujarRectangulo
        If VisorDNI.VisorGDPicture.IsRect Then
            If OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentos = False Then
                EliminarAreaVisor1()
            End If

            ZonaAreaAnverso = New ZonaImagenInches
            With ZonaAreaAnverso
                ' The four zone members are filled through the output arguments of
                ' GetRectCoordinatesOnDocumentInches.
                VisorDNI.VisorGDPicture.GetRectCoordinatesOnDocumentInches(.Izda, .Arriba, .Ancho, .Alto)

            End With

            VisorDNI.VisorGDPicture.ClearRect()
            VisorDNI.InsertarAreaVisor1(ZonaAreaAnverso)
        End If
        AddHandler VisorDNI.VisorGDPicture.MouseUp, AddressOf DibujarRectangulo
    End Sub

    ''' <summary>
    ''' Mirrors DibujarRectangulo for the second viewer, storing the result in ZonaAreaReverso.
    ''' </summary>
    Private Sub DibujarRectangulo2(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        RemoveHandler VisorDNI.VisorGDPicture2.MouseUp, AddressOf DibujarRectangulo2
        If VisorDNI.VisorGDPicture2.IsRect Then
            If OpcionesDigitalizacion.Default.DigitalizacionVariosDocumentos = False Then
                EliminarAreaVisor2()
            End If

            ZonaAreaReverso = New ZonaImagenInches

            With ZonaAreaReverso
                VisorDNI.VisorGDPicture2.GetRectCoordinatesOnDocumentInches(.Izda, .Arriba, .Ancho, .Alto)
            End With

            VisorDNI.VisorGDPicture2.ClearRect()
            VisorDNI.InsertarAreaVisor2(ZonaAreaReverso)
        End If
        AddHandler VisorDNI.VisorGDPicture2.MouseUp, AddressOf DibujarRectangulo2
    End Sub


    Private Sub EstablecerEventoRectanguloConGDViewersReverso()
        AddHandler VisorDNI.VisorGDPicture2.MouseUp, AddressOf DibujarRectangulo2
    End Sub

    ''' <summary>
    ''' FromProperty returns Nothing when the descriptor cannot be found, and the subscription is
    ''' then skipped. Otherwise OnRibbonMinimizeChanged runs every time Ribbon1's IsMinimized value
    ''' changes.
    ''' </summary>
    Private Sub EstablecerEventoRibbonCambiaDeEstado()
        Dim DescriptorPropiedad As System.ComponentModel.DependencyPropertyDescriptor
        Dim evento As EventHandler
        DescriptorPropiedad = DependencyPropertyDescriptor.FromProperty(System.Windows.Controls.Ribbon.Ribbon.IsMinimizedProperty, GetType(System.Windows.Controls.Ribbon.Ribbon))
        If IsNothing(DescriptorPropiedad) = False Then
            evento = AddressOf OnRibbonMinimizeChanged
            DescriptorPropiedad.AddValueChanged(Ribbon1, evento)
        End If
    End Sub

    ''' <summary>
    ''' Resets both the inch zone (to Nothing) and the pixel zone (to an empty ZonaImagen). After
    ''' this, crop handlers receive Nothing for this side.
    ''' </summary>
    Public Sub EliminarAreaVisor1()
        VisorDNI.VisorGDPicture.RemoveAllRegions()
        VisorDNI.VisorGDPicture.Redraw()
        ZonaAreaAnverso = Nothing
        VisorDNI.ZonaAreaAnversoPixel = New ZonaImagen
    End Sub

    Public Sub EliminarAreaVisor2()
        VisorDNI.VisorGDPicture2.RemoveAllRegions()
        VisorDNI.VisorGDPicture2.Redraw()
        ZonaAreaReverso = Nothing
        VisorDNI.ZonaAreaReversoPixel = New ZonaImagen
    End Sub


    ''' <summary>
    ''' Runs the action, then makes the parent split button repeat it, so clicking the main button
    ''' later runs the last action chosen. Setting Handled stops the routed click from travelling
    ''' further up.
    ''' </summary>
    Private Sub BtnEliminarArea_Reverso_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        EliminarAreaVisor2()
        Dim delegado As RoutedEventHandler = New RoutedEventHandler(AddressOf BtnEliminarArea_Reverso_Click)
        AsociateBehaviourToEliminarAreasSplitButton(sender, delegado)
        e.Handled = True
    End Sub

    Private Sub BtnEliminarArea_Anverso_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        EliminarAreaVisor1()
        Dim delegado As RoutedEventHandler = New RoutedEventHandler(AddressOf BtnEliminarArea_Anverso_Click)
        AsociateBehaviourToEliminarAreasSplitButton(sender, delegado)
        e.Handled = True
    End Sub

    Private Sub BtnEliminarAreaSeleccionada_Reverso_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        VisorDNI.BorrarAreaSeleccionadaReverso()
        Dim delegado As RoutedEventHandler = New RoutedEventHandler(AddressOf BtnEliminarAreaSeleccionada_Reverso_Click)
        AsociateBehaviourToEliminarAreasSplitButton(sender, delegado)
        e.Handled = True
    End Sub

    Private Sub BtnEliminarAreaSeleccionada_Anverso_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        VisorDNI.BorrarAreaSeleccionadaAnverso()
        Dim delegado As RoutedEventHandler = New RoutedEventHandler(AddressOf BtnEliminarAreaSeleccionada_Anverso_Click)
        AsociateBehaviourToEliminarAreasSplitButton(sender, delegado)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Acts only when the sender is a RibbonMenuItem or RibbonButton whose Parent is a
    ''' RibbonSplitButton; any other sender changes nothing. The known handlers are cleared first,
    ''' so after the new one is added the button runs a single action. The sender's image is copied
    ''' onto the button.
    ''' </summary>
    Private Sub AsociateBehaviourToEliminarAreasSplitButton(ByVal sender As Object, ByVal delegado As RoutedEventHandler)
        If TypeOf sender Is RibbonMenuItem Then
            Dim parent As DependencyObject = CType(sender, RibbonMenuItem).Parent
            If TypeOf parent Is RibbonSplitButton Then
                Dim boton As RibbonSplitButton = CType(parent, RibbonSplitButton)
                ClearClickHandlersEliminarAreasSplitButton(boton)
                AddHandler boton.Click, delegado
                boton.LargeImageSource = CType(sender, RibbonMenuItem).ImageSource
            End If
        End If
        If TypeOf sender Is RibbonButton Then
            Dim parent As DependencyObject = CType(sender, RibbonButton).Parent
            If TypeOf parent Is RibbonSplitButton Then
                Dim boton As RibbonSplitButton = CType(parent, RibbonSplitButton)
                ClearClickHandlersEliminarAreasSplitButton(boton)
                AddHandler boton.Click, delegado
                boton.LargeImageSource = CType(sender, RibbonButton).LargeImageSource
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delegates built with AddressOf compare equal by target and method, so these removals match
    ''' the handlers added earlier. Removing a handler that is not attached does nothing.
    ''' </summary>
    Private Sub ClearClickHandlersEliminarAreasSplitButton(ByVal splitbutton As RibbonSplitButton)
        RemoveHandler splitbutton.Click, AddressOf BtnEliminarArea_Reverso_Click
        RemoveHandler splitbutton.Click, AddressOf BtnEliminarArea_Anverso_Click
        RemoveHandler splitbutton.Click, AddressOf BtnEliminarAreaSeleccionada_Anverso_Click
        RemoveHandler splitbutton.Click, AddressOf BtnEliminarAreaSeleccionada_Reverso_Click
    End Sub


    ''' <summary>
    ''' Mode 0 crops both sides, 1 crops Anverso and 2 crops Reverso, matching how BtnRecortar_Click
    ''' maps LosDos, Izquierda and Derecha. Both zones are always passed, and either one may be
    ''' Nothing after an area is removed.
    ''' </summary>
    Private Sub CropButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        VisorDNI.RecortarImagenesDocumento(ZonaAreaAnverso, ZonaAreaReverso, 0)
        e.Handled = True
    End Sub
    Private Sub BtnCropAnverso_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        VisorDNI.RecortarImagenesDocumento(ZonaAreaAnverso, ZonaAreaReverso, 1)
        e.Handled = True
    End Sub

    Private Sub BtnCropREverso_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        VisorDNI.RecortarImagenesDocumento(ZonaAreaAnverso, ZonaAreaReverso, 2)
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Photo and signature crops use the same zones as the document crop.
    ''' </summary>
    Private Sub BtnCropFoto_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        VisorDNI.RecortarFotos(ZonaAreaAnverso, ZonaAreaReverso)
        e.Handled = True
    End Sub
    Private Sub BtnCropFirma_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        VisorDNI.RecortarFirmas(ZonaAreaAnverso, ZonaAreaReverso)
        e.Handled = True
    End Sub
    ''' <summary>
    ''' The handlers receive a new RoutedEventArgs, so their Handled assignment goes to that object
    ''' and the original e stays unhandled. A Status other than the three shown does nothing.
    ''' </summary>
    Private Sub BtnRecortar_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim Evento = New RoutedEventArgs(MenuItem.ClickEvent)
        If VisorDNI.Status = Visor.Izquierda Then BtnCropAnverso_Click(sender, Evento)
        If VisorDNI.Status = Visor.Derecha Then BtnCropREverso_Click(sender, Evento)
        If VisorDNI.Status = Visor.LosDos Then CropButton_Click(sender, Evento)
    End Sub

    ''' <summary>
    ''' Watcher events are switched off while areas are extracted, so files created during
    ''' extraction do not reach watcher_FileCreated.
    ''' </summary>
    Private Sub BtnObtenerDocumentos_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.Cursor = Cursors.Wait

        If Not IsNothing(watcher) Then
            watcher.EnableRaisingEvents = False
        End If

        If VisorDNI.ObtenerDocumentosAreas() Then
            MsgBox(LocalizeResources.GetString(ResourceKeys.MainCodeBehind_BtnObtenerDocumentos_Click_MsgBoxDocumentos), MsgBoxStyle.Information, LocalizeResources.GetString(ResourceKeys.MainCodeBehind_BtnObtenerDocumentos_Click_MsgBoxProcesoCompletado))

            ' With the count at 1, in two-sided mode the next watched file takes the second-file
            ' branch and is processed straight away.
            NumArchEscuchados = 1

            ' Areas are cleared only when exactly one document was processed.
            If Me.DigiIdentidad.Procesar.DocumentosProcesados.Count = 1 Then
                EliminarAreaVisor1()
                EliminarAreaVisor2()
            End If

            bMensajeCompletado = False
            EditorDocIdentidad_Descartar(sender, e)
        End If

        If Not IsNothing(watcher) Then
            watcher.EnableRaisingEvents = True
        End If

        Me.Cursor = Cursors.Arrow
        e.Handled = True
    End Sub

    ''' <summary>
    ''' After automatic detection both viewers are left in rectangle-drag mode, so the detected
    ''' areas can be adjusted.
    ''' </summary>
    Private Sub BtnAutodetectarAreas_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.Cursor = Cursors.Wait
        VisorDNI.InsertarAreasAutomatico()
        e.Handled = True

        VisorDNI.VisorGDPicture.MouseMode = GdPicture9.ViewerMouseMode.ModeDragRectangle
        VisorDNI.VisorGDPicture2.MouseMode = GdPicture9.ViewerMouseMode.ModeDragRectangle

        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Uses the same 0/1/2 side codes as the crop handlers. A failure is shown in a message box,
    ''' and Handled is set only on success.
    ''' </summary>
    Private Sub BtnEnderar_Ambos_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            VisorDNI.EnderezarImagenes(0)
            e.Handled = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub BtnEnderar_Anverso_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            VisorDNI.EnderezarImagenes(1)
            e.Handled = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Sub BtnEnderar_Reverso_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            VisorDNI.EnderezarImagenes(2)
            e.Handled = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Dispatches on VisorDNI.Status in the same way as BtnRecortar_Click, with a fresh
    ''' RoutedEventArgs for the handler that is called.
    ''' </summary>
    Private Sub Endezar_Superior_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim Evento = New RoutedEventArgs(MenuItem.ClickEvent)
        If VisorDNI.Status = Visor.Izquierda Then BtnEnderar_Anverso_Click(sender, Evento)
        If VisorDNI.Status = Visor.Derecha Then BtnEnderar_Reverso_Click(sender, Evento)
        If VisorDNI.Status = Visor.LosDos Then BtnEnderar_Ambos_Click(sender, Evento)
    End Sub

End Class
