Imports System.Windows.Controls.Primitives
Imports System.Windows.Threading
Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.Localization
Imports System.Windows.Interop
Imports System.Windows.Media.Animation
Imports System
Partial Public Class ntnOpcionesVentana

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Loaded, AddressOf OnLoad
    End Sub

    Private Sub OnLoad(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Requires the panel to sit directly in a DockPanel, otherwise the cast fails. Example
        ' widths: a host 1000 wide gives 400 above and 600 below, while a host 1500 wide gives
        ' 600, which is capped to 500, so 750 below.
        Dim Zoom As Double = CType(Me.Parent, DockPanel).ActualWidth * 0.4
        If Zoom > 500 Then Zoom = 500 'Máximo tamaño
        vbsuperior.Width = Zoom
        vbinferior.Width = Zoom + Zoom * 0.5
    End Sub

    Private Sub RetablecerOpcionesVentana_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Exits when the user answers No, so only a Yes reaches the reset.
        If MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesVentanaCodeBehind_OnLoad_MsgEstaUsted), MsgBoxStyle.YesNo + MsgBoxStyle.Question, LocalizeResources.GetString(ResourceKeys.ntnOpcionesVentanaCodeBehind_String_MsgDeseaContinuar)) _
            = MsgBoxResult.No Then Exit Sub
        OpcionesVentana.Default.Reset()
    End Sub

    Private Sub CancelarCambios_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesVentanaCodeBehind_CancelarCambios_Click_MsgDeseaEstaUsted) & vbCr &
                    LocalizeResources.GetString(ResourceKeys.ntnOpcionesVentanaCodeBehind_CancelarCambios_Click_MsgSeRestableceran), MsgBoxStyle.YesNo + MsgBoxStyle.Question, LocalizeResources.GetString(ResourceKeys.ntnOpcionesVentanaCodeBehind_String_MsgDeseaContinuar)) = MsgBoxResult.No Then Exit Sub
        ' Runs only after a Yes answer to the two-part message built above.
        OpcionesVentana.Default.Reload()
    End Sub

    ''' <summary>
    ''' Cada vez que se cambi el tipo de posición(manual, pej, centro pantalla), se llena con los datos por defecto de esa opcion
    ''' el valor de las posiciones de TOP y LEFT.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboTipoPosicion_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Skips the update while TextPosIzda is Nothing, and otherwise runs only when the selected
        ' item compares greater than 0.
        If (Not IsNothing(TextPosIzda) AndAlso sender.selecteditem > 0) Then
            Dim PantallaAncho As Double = SystemParameters.PrimaryScreenWidth
            Dim PantallaAlto As Double = SystemParameters.PrimaryScreenHeight
            Dim VentanaAncho As Double = Main.AnchoVentanaMain
            Dim VentanaAlto As Double = Main.AltoVentanaMain
            ' Centres the main window on the primary screen: a 1920x1080 screen and an 800x600
            ' window give a left of 560 and a top of 240.
            TextPosIzda.Text = PantallaAncho / 2 - VentanaAncho / 2
            TextPosAlto.Text = PantallaAlto / 2 - VentanaAlto / 2
        End If
    End Sub


    Private Sub ManterUltimaPosicion_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ManterUltimaPosicion.Click
        ' Acts only when the box is checked and the position item compares greater than 0, so
        ' unchecking leaves the stored location unchanged.
        If ManterUltimaPosicion.IsChecked AndAlso ComboPosicionVentana.SelectedItem > 0 Then
            OpcionesVentana.Default.PosicionVentana = WindowStartupLocation.Manual
        End If
    End Sub

    ''' <summary>
    ''' On leave the hint labels become Hidden rather than Collapsed, so they keep their layout
    ''' space.
    ''' </summary>
    Private Sub btnRestablecer_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
        lblConfig.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub btnRestablecer_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
        lblConfig.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub btnCancelCambios_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
        lblDescartar.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub btnCancelCambios_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
        lblDescartar.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub pnlTitulo_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' begin dragging the window
        Dim window As Window
        window = Window.GetWindow(Me)
        ' GetWindow finds the hosting window, and DragMove needs the left button held down, which
        ' this MouseLeftButtonDown handler ensures.
        window.DragMove()
    End Sub

    Private Sub pnlTitulo_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
        Return 'no hace nada

    End Sub

    Private Sub pnlTitulo_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
        Return 'no hace nada
    End Sub

End Class
