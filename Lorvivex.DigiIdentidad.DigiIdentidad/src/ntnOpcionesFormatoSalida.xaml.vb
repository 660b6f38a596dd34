' Output-format options panel for scanned identity documents: on load it sizes itself from its
' parent, fills the compression combo with localized texts and, when identity scanning is active,
' forces fixed values and locks the options. The photo and signature checkboxes reach into the
' application's main window to show or hide its viewer buttons and switch between one-face and
' two-face views, saving the chosen face in the general options. The cancel button asks for
' confirmation before reloading the stored output-format settings.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Core.IO
Imports Lorvivex.DigiIdentidad.Localization
Imports System.Windows
Imports System.Windows.Controls


''' <summary>
''' Lógica de interacción para ntnOpcionesFormatoSalida.xaml
''' </summary>
Partial Public Class ntnOpcionesFormatoSalida : Inherits UserControl

    ''' <summary>
    ''' Bound as the compression combo's ItemsSource, so list order fixes the selection indices:
    ''' index 0 is Nada, then Alta, Media and Baja.
    ''' </summary>
    Public Property ContentComboCompression As List(Of AyudaEnumerado) = New List(Of AyudaEnumerado) From {
                                New AyudaEnumerado() With {.ID = EnumCompresion.Nada, .TextoDescriptivo = LocalizeResources.GetString(ResourceKeys.EnumCompression_Nothing)},
                                New AyudaEnumerado() With {.ID = EnumCompresion.Alta, .TextoDescriptivo = LocalizeResources.GetString(ResourceKeys.EnumCompression_High)},
                                New AyudaEnumerado() With {.ID = EnumCompresion.Media, .TextoDescriptivo = LocalizeResources.GetString(ResourceKeys.EnumCompression_Medium)},
                                New AyudaEnumerado() With {.ID = EnumCompresion.Baja, .TextoDescriptivo = LocalizeResources.GetString(ResourceKeys.EnumCompression_Low)}
                            }

    ''' <summary>
    ''' Maps each compression value to its resource key so the descriptive texts can be looked up
    ''' again on each load; it holds the same four values as the combo list, so the lookup in OnLoad
    ''' finds every item.
    ''' </summary>
    Private Shared Property CompressionDic As Dictionary(Of EnumCompresion, String) = New Dictionary(Of EnumCompresion, String) From {
                                {EnumCompresion.Nada, ResourceKeys.EnumCompression_Nothing},
                                {EnumCompresion.Alta, ResourceKeys.EnumCompression_High},
                                {EnumCompresion.Media, ResourceKeys.EnumCompression_Medium},
                                {EnumCompresion.Baja, ResourceKeys.EnumCompression_Low}
                            }
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        AddHandler Loaded, AddressOf OnLoad
    End Sub

    ''' <summary>
    ''' Runs on every Loaded event, so the width and the localized texts are recomputed each time
    ''' the control is shown.
    ''' </summary>
    Private Sub OnLoad()

        ' Requires the parent to be a DockPanel, or the cast throws. The panel takes 40% of the
        ' parent width, capped at 500: a parent 1000 wide gives 400, and one 1500 wide gives 600,
        ' cut to 500.
        Dim width = CType(Me.Parent, Controls.DockPanel).ActualWidth * 0.4
        If width > 500 Then
            width = 500
        End If
        ViewBoxPrincipal.Width = width

        'Inicializar la valores que se verán en el combo de compresión
        ComboCompresionImagen.ItemsSource = ContentComboCompression
        ' Rewrites the texts set in the initializer, so they follow the localization current at
        ' load time and not at construction.
        For Each item In ContentComboCompression
            item.TextoDescriptivo = LocalizeResources.GetString(CompressionDic(item.ID))
        Next

        ' With identity scanning active, the options are forced to fixed values (second image
        ' format, compression Nada at index 0, no photo, no signature), a notice is shown and the
        ' whole options container is disabled so they cannot be changed.
        Dim estado As New EstadoEscanIdentidad
        If estado.EstaActivado = True Then
            ComboFormatoImagen.SelectedIndex = 1


            ComboCompresionImagen.SelectedIndex = 0

            chkObtenerFoto.IsChecked = False
            chkObtenerFirma.IsChecked = False


            lblEscanIdentidadActivado.Visibility = Visibility.Visible
            ContenedorOpciones.IsEnabled = False
        End If
    End Sub

    Private Sub btnCancelCambios_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Answering No leaves everything as it is; any other answer reloads the output-format
        ' settings from their stored values.
        If MsgBox(String.Concat(LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxEstaUsted), Microsoft.VisualBasic.ChrW(13), LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxseRestableceran)), MsgBoxStyle.YesNo + MsgBoxStyle.[Question], LocalizeResources.GetString(ResourceKeys.ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxDeseanContinuar)) = MsgBoxResult.No Then
            Return
        End If
        OpcionesFormatoSalida.Default.Reload()


    End Sub
    Private Sub ComboFormatoImagen_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)


        ' An empty combo text leaves the compression combo's enabled state unchanged. Otherwise
        ' compression can only be chosen when the selected item compares equal to 0 or 1.
        If ComboFormatoImagen.Text <> "" Then
            If ComboFormatoImagen.SelectedItem = 0 OrElse ComboFormatoImagen.SelectedItem = 1 Then
                ComboCompresionImagen.IsEnabled = True
            Else
                ComboCompresionImagen.IsEnabled = False
            End If
        End If

    End Sub


    Private Sub btnCancelCambios_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
        lblCancelarCambios.Visibility = Visibility.Visible
    End Sub

    Private Sub btnCancelCambios_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
        lblCancelarCambios.Visibility = Visibility.Hidden
    End Sub



    Private Sub chkObtenerFoto_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles chkObtenerFoto.Click
        ' Requires the application's main window to be of type Main; the handler drives that
        ' window's buttons and viewer directly.
        Dim MainForm = CType(Application.Current.MainWindow, Main)
        If chkObtenerFoto.IsChecked Then
            MainForm.BtnVerDosCaras.Visibility = Visibility.Visible
            MainForm.BtnCropFoto.Visibility = Visibility.Visible
            ' Photo extraction needs both faces visible, so the view switches to both faces and
            ' the choice is saved at once. When both faces are already shown, nothing is saved.
            If OpcionesGeneral.Default.CaraAMostrar <> NtnCarasAMostar.AmbasCaras Then
                MainForm.BtnVerDosCaras.IsChecked = True
                MainForm.VisorDNI.MostrarAmbosVisores()
                OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.AmbasCaras
                OpcionesGeneral.Default.Save()
            End If

            ' Turns on the photo-and-signature view only if it is off, so an already active view
            ' is not redrawn.
            If MainForm.BtnVerFotoYFirma.IsChecked = False Then
                MainForm.BtnVerFotoYFirma.IsChecked = True
                MainForm.BtnVerFotoYFirma.IsEnabled = True
                MainForm.VisorDNI.MostrarFotos(MainForm.VisorDNI.VerFotoYFirma, True)
            End If
        Else
            ' The stored signature setting decides the outcome, not the other checkbox. Only when
            ' neither photo nor signature is wanted are the photo-and-signature view and both crop
            ' buttons turned off; otherwise only the photo crop button is hidden.
            If OpcionesFormatoSalida.Default.ObtenerFirma = False Then
                MainForm.BtnVerFotoYFirma.IsChecked = False
                MainForm.BtnVerFotoYFirma.IsEnabled = False
                MainForm.BtnCropFoto.Visibility = Visibility.Collapsed
                MainForm.BtnCropFirma.Visibility = Visibility.Collapsed
                ' With single-side scanning there is no back face to show, so the view reverts to
                ' the front only and that choice is saved.
                If OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
                    MainForm.BtnVerAnverso.IsChecked = True
                    MainForm.BtnVerDosCaras.Visibility = Visibility.Collapsed
                    MainForm.VisorDNI.MostrarSoloVisor1()
                    OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloAnverso
                    OpcionesGeneral.Default.Save()
                End If
                MainForm.VisorDNI.MostrarFotos(MainForm.VisorDNI.VerFotoYFirma, True)
            Else
                MainForm.BtnCropFoto.Visibility = Visibility.Collapsed
            End If

        End If

    End Sub

    ''' <summary>
    ''' Mirrors the photo handler with the roles of photo and signature swapped.
    ''' </summary>
    Private Sub chkObtenerFirma_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles chkObtenerFirma.Click
        Dim MainForm = CType(Application.Current.MainWindow, Main)
        If chkObtenerFirma.IsChecked = True Then
            MainForm.BtnVerDosCaras.Visibility = Visibility.Visible
            MainForm.BtnCropFirma.Visibility = Visibility.Visible
            If OpcionesGeneral.Default.CaraAMostrar <> NtnCarasAMostar.AmbasCaras Then
                MainForm.BtnVerDosCaras.IsChecked = True
                MainForm.VisorDNI.MostrarAmbosVisores()
                OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.AmbasCaras
                OpcionesGeneral.Default.Save()
            End If
            If MainForm.BtnVerFotoYFirma.IsChecked = False Then
                MainForm.BtnVerFotoYFirma.IsChecked = True
                MainForm.BtnVerFotoYFirma.IsEnabled = True
                MainForm.VisorDNI.MostrarFotos(MainForm.VisorDNI.VerFotoYFirma, True)
            End If

        Else
            ' Here the stored photo setting decides whether the shared photo-and-signature view
            ' must be turned off or only the signature crop button hidden.
            If OpcionesFormatoSalida.Default.ObtenerFoto = False Then
                MainForm.BtnVerFotoYFirma.IsChecked = False
                MainForm.BtnVerFotoYFirma.IsEnabled = False
                MainForm.BtnCropFoto.Visibility = Visibility.Collapsed
                MainForm.BtnCropFirma.Visibility = Visibility.Collapsed
                If OpcionesDigitalizacion.Default.DigitalizacionUnaCara Then
                    MainForm.BtnVerAnverso.IsChecked = True
                    MainForm.BtnVerDosCaras.Visibility = Visibility.Collapsed
                    MainForm.VisorDNI.MostrarSoloVisor1()
                    OpcionesGeneral.Default.CaraAMostrar = NtnCarasAMostar.SoloAnverso
                    OpcionesGeneral.Default.Save()
                End If
                MainForm.VisorDNI.MostrarFotos(MainForm.VisorDNI.VerFotoYFirma, True)
            Else
                MainForm.BtnCropFirma.Visibility = Visibility.Collapsed
            End If

        End If
    End Sub

    Private Sub pnlTitulo_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' Lets the user drag the hosting window by the title panel; this runs on the left-button
        ' press that DragMove needs.
        Window.GetWindow(Me).DragMove()
    End Sub

    Private Sub pnlTitulo_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
    End Sub

    Private Sub pnlTitulo_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
    End Sub

    Private Sub ComboCompresionImagen_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles ComboCompresionImagen.SelectionChanged


    End Sub
End Class
